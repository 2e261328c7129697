''' <summary>計算 (Command2) on the main window: 計算式 Text1 gives the result in Text3.</summary>
Public Class CalculatorTests

    ''' <summary>
    ''' Each call overwrites Text1 and Combo1 and returns whatever Text3 holds after Command2, so a
    ''' refused calculation returns the previous result.
    ''' </summary>
    Private Shared Function Calculate(ByVal main As Form1, ByVal formula As String, ByVal rounding As String) As String
        main.Text1.Text = formula
        main.Combo1.Text = rounding
        main.Command2.PerformClick()
        Return main.Text3.Text
    End Function

    <Fact>
    Public Sub CalculatesFormulaAndRoundsIt()
        Ui.Run(Sub()
                   Dim main = Start(daysAgo:=1)
                   Messages.Clear()
                   ' Empty rounding leaves the result as computed: (1+2)*3^2-√(16) = 3*9-4 = 23.
                   Assert.Equal("23", Calculate(main, "(1+2)*3^2-√(16)", ""))
                   ' Rounding "2" keeps two decimals, so 10/3 gives 3.33. Rounding "3" on
                   ' sin(750°) gives 0.5 because 750° is reduced to 30°.
                   Assert.Equal("3.33", Calculate(main, "10/3", "2"))
                   Assert.Equal("0.5", Calculate(main, "sin(750°)", "3"))
                   Assert.Equal("-0.5", Calculate(main, "sin(-750°)", "3"))
                   Assert.Empty(Messages)
                   CloseAll()
               End Sub)
    End Sub

    <Fact>
    Public Sub NonNumericRoundingIsRefused()
        Ui.Run(Sub()
                   Dim main = Start(daysAgo:=1)
                   ' A known value in Text3 shows that a refused rounding leaves the previous
                   ' result in place.
                   main.Text3.Text = "7"
                   Messages.Clear()
                   Assert.Equal("7", Calculate(main, "1+1", "a"))
                   Assert.Equal({"丸める値は正の数値を入力してください。"}, Messages)
                   CloseAll()
               End Sub)
    End Sub

    <Fact>
    Public Sub DrawingTextAndUnitAreShown()
        Ui.Run(Sub()
                   Dim main = Start(daysAgo:=1)
                   Calculate(main, "x^(2)+1", "")
                   ' Text2 receives the drawing text of the formula, and choosing a unit in Combo2
                   ' writes that unit's drawing text to Text9.
                   Assert.Equal("x\A1;{\H0.7x;\S2^;}＋1", main.Text2.Text)
                   main.Combo2.SelectedIndex = main.Combo2.Items.IndexOf("m^(2)")
                   Assert.Equal("m\A1;{\H0.7x;\S2^;}", main.Text9.Text)
                   CloseAll()
               End Sub)
    End Sub

End Class
