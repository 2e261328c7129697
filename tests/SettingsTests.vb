''' <summary>設定 (Command29): Form2, the units and rounding of values fetched from a drawing.</summary>
Public Class SettingsTests

    <Fact>
    Public Sub ChosenUnitsShowInDataPanelAndHoldAfterClosing()
        Ui.Run(Sub()
                   Dim main = Start(daysAgo:=1)
                   ' The label reads mm to mm while Option1, Option4 and Check2 are the checked
                   ' defaults.
                   Assert.Equal("mm  →　mm", main.Label10.Text)
                   main.Command29.PerformClick()
                   ' Settle lets Form2 finish showing before its Visible and options are read.
                   Ui.Settle()
                   Dim settings = Forms.Form2
                   Assert.True(settings.Visible)
                   Assert.Equal("設定", settings.Text)
                   Assert.True(settings.Option1.Checked AndAlso settings.Option4.Checked AndAlso settings.Check2.Checked)

                   settings.Option2.PerformClick()
                   settings.Option3.PerformClick()
                   ' The label already reads m to m after the two option clicks and before Form2
                   ' closes.
                   Assert.Equal("m  →　m", main.Label10.Text)

                   settings.Close()
                   Ui.Settle()
                   Assert.False(settings.Visible)
                   main.Command29.PerformClick()
                   Ui.Settle()
                   ' Reopening gives back the same Form2 instance, so the options still checked
                   ' below are the ones set before closing.
                   Assert.Same(settings, Forms.Form2)
                   Assert.True(settings.Visible)
                   Assert.True(settings.Option2.Checked AndAlso settings.Option3.Checked)
                   Assert.Equal("m  →　m", main.Label10.Text)
                   CloseAll()
               End Sub)
    End Sub

End Class
