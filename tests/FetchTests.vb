''' <summary>The fetch buttons of the data panel (取込), which read a value from AutoCAD.</summary>
Public Class FetchTests

    <Fact>
    Public Sub FetchWithoutAutoCadSaysItIsNotRunning()
        Ui.Run(Sub()
                   Dim main = Start(daysAgo:=1)
                   Messages.Clear()
                   main.Command6.PerformClick()
                   Assert.Equal({"AutoCADが起動していません"}, Messages)
                   Assert.Equal("", main.Text14(0).Text)
                   Assert.Equal("", GetAuto.TextHist)
                   Assert.Equal("", Acad.dwgName & "")
                   CloseAll()
               End Sub)
    End Sub

End Class
