''' <summary>試用版解除 (Dialog1) and 製品情報 (AboutBox1).</summary>
Public Class DialogTests

    <Fact>
    Public Sub AboutBoxShowsVersionAndOkClosesIt()
        Ui.Run(Sub()
                   ' The About box is opened on its own, with no main window shown.
                   Dim box = Forms.AboutBox1
                   box.Show()
                   Ui.Settle()
                   Dim v = GetType(Form1).Assembly.GetName().Version
                   Assert.Equal("製品情報", box.Text)
                   Assert.Equal("LT_CALC2 Ver" & v.Major & "." & v.Minor & "." & v.Revision, box.LabelVersion.Text)
                   box.OK_Button.PerformClick()
                   Ui.Settle()
                   Assert.False(box.Visible)
                   CloseAll()
               End Sub)
    End Sub

    <Fact>
    Public Sub WrongPasswordKeepsTrialAndCancelCloses()
        Ui.Run(Sub()
                   Dim main = Start(daysAgo:=1)
                   main.Cmd_Part.PerformClick()
                   Ui.Settle()
                   Dim dlg = Forms.Dialog1
                   Assert.True(dlg.Visible)
                   ' Cmd_Part opens Dialog1 with the password masked by "*".
                   Assert.Equal("*"c, dlg.TextBox1.PasswordChar)

                   Messages.Clear()
                   dlg.TextBox1.Text = "wrong"
                   dlg.OK_Button.PerformClick()
                   Ui.Settle()
                   ' A wrong password gives one message and keeps the dialog open and the trial
                   ' caption. It writes no value under File.keyname.
                   Assert.Equal({"パスワードが間違っています。"}, Messages)
                   Assert.True(dlg.Visible)
                   Assert.Equal("試用版解除", main.Cmd_Part.Text)
                   Dim key = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\nan\sogo")
                   Assert.Null(key.GetValue(File.keyname))
                   key.Close()

                   ' Cancel hides the dialog.
                   dlg.Cancel_Button.PerformClick()
                   Ui.Settle()
                   Assert.False(dlg.Visible)
                   CloseAll()
               End Sub)
    End Sub

End Class
