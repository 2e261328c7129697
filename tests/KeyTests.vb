''' <summary>The keys of the main window, which edit 基本式 (Text13) or 計算式 (Text1) at the caret.</summary>
Public Class KeyTests

    ''' <summary>Each key with the text it inserts and how far the caret then stands back from its end.</summary>
    Private Shared Function Keys(ByVal main As Form1) As List(Of Tuple(Of Button, String, Integer))
        Dim list As New List(Of Tuple(Of Button, String, Integer))
        Dim add = Sub(b As Button, text As String, back As Integer) list.Add(Tuple.Create(b, text, back))
        add(main.Command5, "＋", 0)
        add(main.マイナス, "－", 0)
        add(main.かける, "×", 0)
        add(main.割る, "÷", 0)
        add(main.スラッシュ, "/", 0)
        ' A back of 1 leaves the caret between the brackets of √(); for sin(°), a back of 2 leaves
        ' it just after "(".
        add(main.ルート, "√()", 1)
        add(main.パイ, "π", 0)
        add(main.Command1, "sin(°)", 2)
        add(main.コサイン, "cos(°)", 2)
        add(main.Command7, "tan(°)", 2)
        add(main.Command8, "sin^(-1)()", 1)
        add(main.Command9, "cos^(-1)()", 1)
        add(main.Command10, "tan^(-1)()", 1)
        add(main.小カッコ, "()", 1)
        add(main.中カッコ, "｛｝", 1)
        add(main.大カッコ, "[]", 1)
        add(main.上付き, "^()", 1)
        add(main.下付き, "_()", 1)
        ' Character i is the text of _Command26_i. Spaces mark indices 10 and 22, which are
        ' skipped, so 22 pad keys join the list.
        Dim pad = "0123456789 .ＡＢＣＤＥＦＧＨＩＪ ,"
        For i = 0 To 23
            If pad(i) <> " "c Then add(CType(main.Controls.Find("_Command26_" & i, True)(0), Button), pad(i), 0)
        Next
        Return list
    End Function

    <Fact>
    Public Sub KeysInsertAtTheCaretOfTheActiveFormula()
        Ui.Run(Sub()
                   Dim main = Start(daysAgo:=1)
                   ' Option19 makes 基本式 Text13 the active box and Option18 makes 計算式 Text1 active;
                   ' every key must edit only the active one.
                   For Each active In {main.Option19, main.Option18}
                       active.Checked = True
                       Dim box = If(active Is main.Option19, main.Text13, main.Text1)
                       Dim other = If(active Is main.Option19, main.Text1, main.Text13)
                       other.Text = "keep"
                       For Each key In Keys(main)
                           box.Text = "12"
                           box.SelectionStart = 1
                           key.Item1.PerformClick()
                           Assert.Equal("1" & key.Item2 & "2", box.Text)
                           ' With "12" and the caret at 1, the text goes in between the digits and
                           ' the caret lands at 1 + length - back. For "sin(°)" that is 1 + 6 - 2
                           ' = 5, right after "(".
                           Assert.Equal(1 + key.Item2.Length - key.Item3, box.SelectionStart)
                       Next
                       Assert.Equal("keep", other.Text)
                   Next

                   main.Option2.Checked = True
                   For Each key In {main.Command1, main.コサイン, main.Command7}
                       main.Text1.Text = ""
                       key.PerformClick()
                       ' With Option2 checked, the trig keys insert the lower-cased button caption
                       ' followed by "(°'")", and the caret stops at 4, right after "(".
                       Assert.Equal(key.Text.Trim().ToLower() & "(°'"")", main.Text1.Text)
                       Assert.Equal(4, main.Text1.SelectionStart)
                   Next
                   CloseAll()
               End Sub)
    End Sub

    <Fact>
    Public Sub EnteringABoxMakesItActive()
        Ui.Run(Sub()
                   Dim main = Start(daysAgo:=1)
                   main.Text1.Focus()
                   Ui.Settle()
                   ' Focusing a box checks its option button, and pad keys then go to that box.
                   Assert.True(main.Option18.Checked)
                   main.Text13.Focus()
                   Ui.Settle()
                   Assert.True(main.Option19.Checked)
                   main._Command26_1.PerformClick()
                   Assert.Equal("1", main.Text13.Text)
                   CloseAll()
               End Sub)
    End Sub

    <Fact>
    Public Sub BackAndArrowsAtStartMiddleAndEnd()
        Ui.Run(Sub()
                   Dim main = Start(daysAgo:=1)
                   For Each active In {main.Option19, main.Option18}
                       active.Checked = True
                       Dim box = If(active Is main.Option19, main.Text13, main.Text1)
                       Dim press = Function(b As Button, caret As Integer) As String
                                       box.Text = "123"
                                       box.SelectionStart = caret
                                       b.PerformClick()
                                       Return box.Text & "|" & box.SelectionStart
                                   End Function
                       ' Command27 deletes the character before the caret, or the first character
                       ' when the caret is at the start. Caret 2 in "123" gives "13" with the
                       ' caret at 1.
                       Assert.Equal("23|0", press(main.Command27, 0))
                       Assert.Equal("13|1", press(main.Command27, 2))
                       Assert.Equal("12|2", press(main.Command27, 3))
                       ' Command38 moves the caret one left and stops at 0. Command39 moves it one
                       ' right and stops at the end, so an empty box keeps it at 0.
                       Assert.Equal("123|0", press(main.Command38, 0))
                       Assert.Equal("123|1", press(main.Command38, 2))
                       Assert.Equal("123|2", press(main.Command38, 3))
                       Assert.Equal("123|1", press(main.Command39, 0))
                       Assert.Equal("123|3", press(main.Command39, 2))
                       Assert.Equal("123|3", press(main.Command39, 3))
                       box.Text = ""
                       main.Command39.PerformClick()
                       Assert.Equal(0, box.SelectionStart)
                   Next
                   CloseAll()
               End Sub)
    End Sub

    <Fact>
    Public Sub ClearAsksFirstThenEmptiesTheSevenFields()
        Ui.Run(Sub()
                   Dim main = Start(daysAgo:=1)
                   ' These are the seven fields that Command28 clears; the value box Text14_0 is
                   ' outside them.
                   Dim fields As Control() = {main.Text1, main.Text2, main.Text3, main.Text13, main.Text4, main.Combo2, main.Text9}
                   For Each c In fields
                       c.Text = "x"
                   Next
                   main._Text14_0.Text = "5"
                   Messages.Clear()
                   Replies.Enqueue("Cancel")
                   main.Command28.PerformClick()
                   ' With "Cancel" queued, the confirmation is declined after showing this exact
                   ' text, and every field keeps "x".
                   Assert.Equal({"「基本式・計算式・答え・単位」をクリアします。" & vbCr & "よろしいですか？"}, Messages)
                   Assert.All(fields, Sub(c) Assert.Equal("x", c.Text))

                   ' Without a queued reply the clear goes through, emptying all seven fields
                   ' while Text14_0 keeps "5".
                   main.Command28.PerformClick()
                   Assert.All(fields, Sub(c) Assert.Equal("", c.Text))
                   Assert.Equal("5", main._Text14_0.Text)
                   CloseAll()
               End Sub)
    End Sub

End Class
