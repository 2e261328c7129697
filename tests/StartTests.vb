''' <summary>Starting and ending the program, and the trial period it runs in.</summary>
Public Class StartTests

    <Fact>
    Public Sub FirstRunShowsTrialMessageAndKeepsScriptFileWhileOpen()
        Ui.Run(Sub()
                   ' Closing earlier forms and deleting the script file lets the test see this
                   ' start create the file.
                   CloseAll()
                   If IO.File.Exists(ScrPath) Then IO.File.Delete(ScrPath)
                   Dim main = Start()

                   ' With no earlier start, the message names the full 15-day trial.
                   Assert.Equal({"「LT_CALC2」を使用いただきありがとうございます。" & vbCr & vbCr & " 試用版として起動します。試用期間は「15」日間です。"}, Messages)
                   Assert.StartsWith("LT_CALC2 Ver", main.Text)
                   Assert.Equal("試用版解除", main.Cmd_Part.Text)
                   Assert.True(IO.File.Exists(ScrPath))

                   main.Close()
                   Ui.Settle()
                   ' The script file exists only while the form is open; closing the form removes
                   ' it.
                   Assert.False(IO.File.Exists(ScrPath))
               End Sub)
    End Sub

    <Fact>
    Public Sub ExpiredTrialLocksCtoJ()
        Ui.Run(Sub()
                   ' Twenty days is past the 15-day trial, so the expiry message shows and the
                   ' registration button text changes.
                   Dim main = Start(daysAgo:=20)
                   Assert.Equal({"試用期間「15」日を過ぎています。パスワードを入手してください。"}, Messages)
                   AssertLockedFromC(main, True)
                   Assert.Equal("製品登録", main.Cmd_Part.Text)
                   CloseAll()
               End Sub)
    End Sub

    <Fact>
    Public Sub TrialStartedFiveDaysAgoHasTenDaysLeft()
        Ui.Run(Sub()
                   Dim main = Start(daysAgo:=5)
                   ' Five days into a 15-day trial leaves 15 − 5 = 10 days.
                   Assert.Equal({"試用版として起動します。試用期間はあと「10」日間です。"}, Messages)
                   AssertLockedFromC(main, False)
                   Assert.Equal("試用版解除", main.Cmd_Part.Text)
                   CloseAll()
               End Sub)
    End Sub

    ''' <summary>
    ''' When locked, rows 0 and 1 stay enabled and editable and rows 2 to 9 are disabled and
    ''' read-only; unlocked, all ten are open. Row i's button is Command6 for row 0 and "Command1"
    ''' &amp; i otherwise, so row 3 checks Command13.
    ''' </summary>
    Private Shared Sub AssertLockedFromC(ByVal main As Form1, ByVal locked As Boolean)
        For i = 0 To 9
            Dim open = i < 2 OrElse Not locked
            Assert.Equal(open, main.Text14(i).Enabled)
            Assert.Equal(open, Not main.Text14(i).ReadOnly)
            Dim name = CType(main.Controls.Find("_Text23_" & i, True)(0), TextBox)
            Assert.Equal(open, name.Enabled)
            Assert.Equal(open, Not name.ReadOnly)
            Assert.Equal(open, main.Controls.Find(If(i = 0, "Command6", "Command1" & i), True)(0).Enabled)
        Next
    End Sub

    <Fact>
    Public Sub EndButtonEndsTheProgram()
        Ui.Run(Sub()
                   Dim main = Start(daysAgo:=1)
                   ' Button1 is pressed after Cmd_Data.
                   main.Cmd_Data.PerformClick()
                   main.Button1.PerformClick()
                   Ui.Settle()
                   Assert.False(main.Visible)
                   ' Absence from OpenForms shows the form was closed, not just hidden.
                   Assert.DoesNotContain(main, Application.OpenForms.Cast(Of Form)())
                   CloseAll()
               End Sub)
    End Sub

End Class
