''' <summary>
''' Checks that help.htm sits beside the program and mentions 計算式.
''' </summary>
Public Class HelpTests

    <Fact>
    Public Sub HelpPageStandsBesideTheProgram()
        Dim page = IO.Path.Combine(ExeFolder, "help.htm")
        Assert.True(IO.File.Exists(page))
        Assert.Contains("計算式", IO.File.ReadAllText(page))
    End Sub

End Class
