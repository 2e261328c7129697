''' <summary>The fetch buttons of the data panel (取込), which read a value from AutoCAD.</summary>
Public Class FetchTests

    <Fact>
    Public Sub FetchWithoutAutoCadSaysItIsNotRunning()
        Ui.Run(Sub()
                   Dim main = Start(daysAgo:=1)
                   Messages.Clear()
                   main.Command6.PerformClick()
                   ' With no AutoCAD running, Command6 shows only this message and leaves the
                   ' value box, the text-window history and the drawing name empty.
                   Assert.Equal({"AutoCADが起動していません"}, Messages)
                   Assert.Equal("", main.Text14(0).Text)
                   Assert.Equal("", GetAuto.TextHist)
                   Assert.Equal("", Acad.dwgName & "")
                   CloseAll()
               End Sub)
    End Sub

    <Fact>
    Public Sub DxfValuesCarryTheirFileLines()
        IO.File.WriteAllLines(IO.Path.Combine(ExeFolder, "MK_Autofile.dxf"), {"  0", "SECTION", "  2", "TABLES", "  0", "TABLE", "  2", "LAYER", "  0", "LAYER", "  2", "WALL", "  0", "ENDTAB"})
        ' WALL is the 12th line of MK_Autofile.dxf, so DataList records it as "12/WALL" plus a
        ' tab. The return value carries a tab, the group code and a carriage return before it.
        Assert.Equal(vbTab & "2/" & vbCr & "WALL", acad_Tool.DxfExtract2("TABLES", "LAYER", "LAYER", "2"))
        Assert.Equal("12/WALL" & vbTab, acad_Tool.DataList)
    End Sub

End Class
