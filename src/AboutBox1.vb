''' <summary>
''' 製品情報: 登録済みのときに Dialog1 の代わりに開く。
''' </summary>
Public Class AboutBox1

    Private Sub AboutBox1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Form1 のタイトルと同じ書き方でバージョンを表示する
        LabelVersion.Text = "LT_CALC2 Ver" & My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision
    End Sub

    ''' <summary>
    ''' The OK button only closes the box; it saves nothing and returns no result.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.Close()
    End Sub

End Class
