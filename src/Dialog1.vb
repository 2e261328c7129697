''' <summary>
''' A password prompt that unlocks the main form. On load it reads the registration flag through
''' File.regGetM; if the flag is already set it closes itself and shows AboutBox1 instead, otherwise
''' it masks the text box. On OK, a matching entry is saved through File.regSetM, and the same Form1
''' controls that File.pass_Siyo disables when the trial expires are enabled again. A wrong entry
''' shows a warning and keeps the text box ready for another try. Both buttons then bring Form1 to
''' the front with TopMost.
''' </summary>
Public Class Dialog1

    '_____________________________________
    ' パスワードを入力
    '_____________________________________
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Dim strPassword As String = "j9hzrq2ldagf"
        ' The entry must equal the fixed string exactly; a blank or partly matching entry goes to
        ' the warning branch.
        If TextBox1.Text = strPassword Then
            ' パスワードが正しい時はレジストリに書き込む
            File.regSetM()
            ' 入力制限を解除する
            With Form1
                ' This block undoes the expired-trial lockout in File.pass_Siyo one control at a
                ' time: rows 2 to 9 of the _Text14 and _Text23 boxes are enabled, made writable
                ' and given back the system window colour (&H80000005) in place of the grey
                ' &HE0E0E0. Any box that pass_Siyo locks has to be unlocked here as well, or it
                ' stays grey after registration.
                ._Text14_2.Enabled = True
                ._Text14_3.Enabled = True
                ._Text14_4.Enabled = True
                ._Text14_5.Enabled = True
                ._Text14_6.Enabled = True
                ._Text14_7.Enabled = True
                ._Text14_8.Enabled = True
                ._Text14_9.Enabled = True
                ._Text14_2.ReadOnly = False
                ._Text14_3.ReadOnly = False
                ._Text14_4.ReadOnly = False
                ._Text14_5.ReadOnly = False
                ._Text14_6.ReadOnly = False
                ._Text14_7.ReadOnly = False
                ._Text14_8.ReadOnly = False
                ._Text14_9.ReadOnly = False
                ._Text14_2.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
                ._Text14_3.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
                ._Text14_4.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
                ._Text14_5.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
                ._Text14_6.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
                ._Text14_7.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
                ._Text14_8.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
                ._Text14_9.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
                ._Text23_2.Enabled = True
                ._Text23_3.Enabled = True
                ._Text23_4.Enabled = True
                ._Text23_5.Enabled = True
                ._Text23_6.Enabled = True
                ._Text23_7.Enabled = True
                ._Text23_8.Enabled = True
                ._Text23_9.Enabled = True
                ._Text23_2.ReadOnly = False
                ._Text23_3.ReadOnly = False
                ._Text23_4.ReadOnly = False
                ._Text23_5.ReadOnly = False
                ._Text23_6.ReadOnly = False
                ._Text23_7.ReadOnly = False
                ._Text23_8.ReadOnly = False
                ._Text23_9.ReadOnly = False
                ._Text23_2.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
                ._Text23_3.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
                ._Text23_4.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
                ._Text23_5.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
                ._Text23_6.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
                ._Text23_7.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
                ._Text23_8.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
                ._Text23_9.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
                ' Command12 to Command19 are the buttons that pass_Siyo disables on expiry.
                .Command12.Enabled = True
                .Command13.Enabled = True
                .Command14.Enabled = True
                .Command15.Enabled = True
                .Command16.Enabled = True
                .Command17.Enabled = True
                .Command18.Enabled = True
                .Command19.Enabled = True
                ' The caption and tooltip are the same ones that pass_Siyo sets for a registered
                ' user, so the form looks the same now as it will on the next start.
                .Cmd_Part.Text = "製品情報"
                .ToolTip1.SetToolTip(.Cmd_Part, "バージョンなど製品情報を表示します。") 'ツールチップ
            End With
            Me.Close()

        Else
            MessageBox.Show("パスワードが間違っています。",
                             "警告",
                             MessageBoxButtons.OK,
                             MessageBoxIcon.Hand)
            ' Focus goes back to the text box so the user can type again at once.
            TextBox1.Focus()
            ' Leaving here skips the TopMost step below, so Form1 is brought to the front only
            ' after a correct password.
            Exit Sub
        End If

        ' 最前面にする
        Form1.TopMost = True
    End Sub

    '_____________________________________
    ' キャンセル・バツボタン
    '_____________________________________
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        ' Cancel writes nothing to the registry, so the controls stay as pass_Siyo left them.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()

        ' 最前面にする
        Form1.TopMost = True
    End Sub

    '_____________________________________
    ' Load
    '_____________________________________
    Private Sub Dialog1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'レジストリから取り出す（読み込む）
        Call File.regGetM()

        ' パスワード制限
        If File.regTyp <> 1 Then
            ' The entry is masked only while the registration flag is not set.
            TextBox1.PasswordChar = "*"c
        Else
            ' 解除されている場合は、この画面を閉じる
            Me.Close()
            ' When regTyp is 1 the prompt is not needed: the dialog closes and the product
            ' information box opens in its place.
            AboutBox1.Show()
        End If
    End Sub

End Class
