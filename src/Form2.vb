''' <summary>
''' 設定: 図面の単位と取込む値の単位、取込んだ値を丸めるかどうか。
''' GetAcadData が取込みのたびに既定のインスタンスから読む。
''' </summary>
Public Class Form2

    '_____________________________________
    ' 単位の変更をデータ入力の Label10 に表示する
    '_____________________________________
    Private Sub 単位_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles Option1.CheckedChanged, Option2.CheckedChanged, Option3.CheckedChanged, Option4.CheckedChanged
        ' InitializeComponent の初期値では Form1 に触れない
        If Not Me.Created Then Exit Sub
        Form1.Label10.Text = If(Option1.Checked, "mm", "m") & "  →　" & If(Option4.Checked, "mm", "m")
    End Sub

    '_____________________________________
    ' バツボタン
    '_____________________________________
    Private Sub Form2_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' 隠すだけにして、選んだ単位を次の取込みまで保つ
        If e.CloseReason = CloseReason.UserClosing Then
            ' Closes for any other reason, such as Windows shutting down or the application
            ' exiting, are not cancelled.
            e.Cancel = True
            Me.Hide()
        End If
    End Sub

End Class
