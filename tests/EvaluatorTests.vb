''' <summary>The rules of the formula evaluator (module susiki) that 計算 rests on.</summary>
Public Class EvaluatorTests

    Private Shared Function Eval(ByVal formula As String) As Double
        ' Calls the evaluator directly, without the main window, holding the formula in an Object
        ' variable for the call.
        Dim text As Object = formula
        Return susiki.数式(text)
    End Function

    <Fact>
    Public Sub OperatorsBindAndFoldLeftToRight()
        Ui.Run(Sub()
                   Assert.Equal(14, Eval("2+3*4"))
                   Assert.Equal(3, Eval("8-3-2"))
                   Assert.Equal(1, Eval("8/4/2"))
                   ' Powers fold left like the other operators, so 2^3^2 = (2^3)^2 = 64. A leading
                   ' minus binds before the power, so -2^2 = 4.
                   Assert.Equal(64, Eval("2^3^2"))
                   Assert.Equal(4, Eval("-2^2"))
                   Assert.Equal(9, Eval("(1+2)*3"))
               End Sub)
    End Sub

    <Fact>
    Public Sub DivisionWithZeroGivesZero()
        Ui.Run(Sub()
                   ' A zero divisor yields 0 instead of an error or infinity.
                   Assert.Equal(0, Eval("5/0"))
                   Assert.Equal(0, Eval("0/5"))
               End Sub)
    End Sub

    <Fact>
    Public Sub FullWidthSignsBracketsAndSubscriptsAreRead()
        Ui.Run(Sub()
                   ' Full-width digits, ×, ÷ and brackets are read like their ASCII forms: ２×３÷４ =
                   ' 6/4 = 1.5.
                   Assert.Equal(1.5, Eval("２×３÷４"))
                   Assert.Equal(3, Eval("（１＋２）"))
                   Assert.Equal(9, Eval("{[1+2]*3}"))
                   Assert.Equal(9, Eval("｛1+2｝×3"))
                   Assert.Equal(6.28318530717958, Eval("2*π"), 12)
                   ' A subscript _( ) is dropped from the value, closed or not: 2_(1)+3 = 5 and
                   ' 2_(1 = 2. A comma is read as a thousands separator.
                   Assert.Equal(5, Eval("2_(1)+3"))
                   Assert.Equal(2, Eval("2_(1"))
                   Assert.Equal(1234, Eval("1,234"))
               End Sub)
    End Sub

    <Fact>
    Public Sub TrigonometryTakesDegreesOrSexagesimal()
        Ui.Run(Sub()
                   Dim main = Forms.Form1
                   Assert.Equal(0.5, Eval("cos(60°)"), 12)
                   Assert.Equal(1, Eval("tan(45°)"), 12)
                   ' With the default angle setting the part after ° is not counted, so this is
                   ' sin 30° = 0.5.
                   Assert.Equal(0.5, Eval("sin(30°15'36"")"), 12)
                   Assert.Equal(1.5, Eval("sin(30°)+cos(60°)+2*sin(30°)-0.5"), 12)
                   Assert.Equal(0, Eval("cos(90°)"), 12)
                   Messages.Clear()
                   ' pi() multiplies like π: 0.5 × π = π/2, with no message shown.
                   Assert.Equal(Math.PI / 2, Eval("sin(30°)*pi()"), 12)
                   Assert.Empty(Messages)
                   main.Option2.Checked = True
                   ' Option2 on the main window makes minutes and seconds count: 30 + 15/60 +
                   ' 36/3600 = 30.26°, converted at 57.2957795130823 degrees per radian.
                   Assert.Equal(Math.Sin(30.26 / 57.2957795130823), Eval("sin(30°15'36"")"), 12)
                   CloseAll()
               End Sub)
    End Sub

    <Fact>
    Public Sub InverseFormsGiveDegrees()
        Ui.Run(Sub()
                   Assert.Equal(30, Eval("sin^(-1)(0.5)"), 9)
                   Assert.Equal(60, Eval("cos^(-1)(0.5)"), 9)
                   Assert.Equal(45, Eval("tan^(-1)(1)"), 9)
                   Assert.Equal(30, Eval("sin^(-1)(1/2)"), 9)
                   Assert.Equal(90, Eval("sin^(-1)(1)"), 9)
                   Assert.Equal(180, Eval("cos^(-1)(-1)"), 9)
                   Messages.Clear()
                   Eval("sin^(-1)(2)")
                   ' An argument outside -1 to 1 shows this one message.
                   Assert.Equal({"求める角度のサインの値を、-1 ～ 1 の範囲で指定して下さい。"}, Messages)
               End Sub)
    End Sub

    <Fact>
    Public Sub AnglesAboveOneTurnAreReduced()
        Ui.Run(Sub()
                   ' ma360 removes whole turns and keeps the sign, so 750 gives 30 and -750 gives
                   ' -30. It leaves exactly 360 as 360.
                   Assert.Equal(30.0, susiki.ma360(750.0))
                   Assert.Equal(-30.0, susiki.ma360(-750.0))
                   Assert.Equal(360.0, susiki.ma360(360.0))
                   Assert.Equal(0.5, Eval("sin(750°)"), 12)
                   Assert.Equal(-0.5, Eval("sin(-750°)"), 12)
                   Assert.Equal(0.5, Eval("cos(420°)"), 12)
                   CloseAll()
               End Sub)
    End Sub

    <Fact>
    Public Sub FunctionsTakeTheirArgument()
        Ui.Run(Sub()
                   Assert.Equal(9, Eval("sqrt(9)^2"))
                   Assert.Equal(4, Eval("√(16)"))
                   Assert.Equal(3, Eval("abs(-3)"))
                   ' int rounds toward negative infinity, so -2.5 gives -3; an unknown name such
                   ' as foo gives 0.
                   Assert.Equal(-3, Eval("int(-2.5)"))
                   Assert.Equal(1, Eval("exp(0)"))
                   Assert.Equal(2, Eval("log(exp(2))"), 12)
                   Assert.Equal(0, Eval("foo(2)"))
               End Sub)
    End Sub

    <Fact>
    Public Sub DrawingTextStacksPowersAndSubscripts()
        Ui.Run(Sub()
                   ' Drawing text turns ^( ) and _( ) into AutoCAD MText stacks at 0.7 height,
                   ' with the power before ^ and the subscript after it. A power a/b becomes a#b,
                   ' sqrt becomes √, and + and * become ＋ and ×. An unclosed bracket gives the
                   ' same text.
                   Assert.Equal("x\A1;{\H0.7x;\S2^;}＋1", susiki.作図文字("x^(2)+1"))
                   Assert.Equal("x\A1;{\H0.7x;\S1#2;}", susiki.作図文字("x^(1/2)"))
                   Assert.Equal("a\A1;{\H0.7x;\S^1;}×√(2)", susiki.作図文字("a_(1)*sqrt(2)"))
                   Assert.Equal("x\A1;{\H0.7x;\S2^;}", susiki.作図文字("x^(2"))
                   Assert.Equal("a\A1;{\H0.7x;\S^1;}", susiki.作図文字("a_(1"))
               End Sub)
    End Sub

End Class
