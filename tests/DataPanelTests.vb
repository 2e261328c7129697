''' <summary>The data panel (データ入力): names and values of Ａ–Ｊ and the buttons that use them.</summary>
Public Class DataPanelTests

    ''' <summary>
    ''' Looks up _Text23_0 to _Text23_9 anywhere in the form's control tree and returns them in
    ''' index order, so entry i pairs with Text14(i).
    ''' </summary>
    Private Shared Function Names(ByVal main As Form1) As TextBox()
        Return Enumerable.Range(0, 10).Select(Function(i) CType(main.Controls.Find("_Text23_" & i, True)(0), TextBox)).ToArray()
    End Function

    <Fact>
    Public Sub OpeningAndClosingResizesTheWindow()
        Ui.Run(Sub()
                   Dim main = Start(daysAgo:=1)
                   ' Each click toggles the panel: the caption flips, and the window takes the
                   ' width of Panel_Size2 when open and Panel_Size1 when closed.
                   main.Cmd_Data.PerformClick()
                   Assert.Equal("データ入力閉じる", main.Cmd_Data.Text)
                   Assert.Equal(main.Panel_Size2.Width, main.Width)
                   main.Cmd_Data.PerformClick()
                   Assert.Equal("データ入力開く", main.Cmd_Data.Text)
                   Assert.Equal(main.Panel_Size1.Width, main.Width)
                   CloseAll()
               End Sub)
    End Sub

    ''' <summary>Raises the box's key events as a key press does; True when the box takes the character.</summary>
    Private Shared Function Takes(ByVal box As TextBox, ByVal ch As Char) As Boolean
        Dim e As New KeyPressEventArgs(ch)
        ' OnKeyPress is protected, so it is reached through reflection. A handler that refuses the
        ' character sets Handled, which is why Not Handled means the box took it.
        GetType(Control).GetMethod("OnKeyPress", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(box, {e})
        Return Not e.Handled
    End Function

    Private Shared Sub KeyDown(ByVal box As TextBox, ByVal key As Keys)
        ' Uses the same reflection route for OnKeyDown, for the arrow keys. The move is read
        ' afterwards from which box has focus.
        GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(box, {New KeyEventArgs(key)})
    End Sub

    <Fact>
    Public Sub BoxesTakeNumbersOnlyAndKeysMoveBetweenThem()
        Ui.Run(Sub()
                   Dim main = Start(daysAgo:=1)
                   main.Cmd_Data.PerformClick()
                   For Each boxes In {main.Text14, Names(main)}
                       ' Of the characters tried, only digits, ".", "-" and backspace are taken;
                       ' "+", "*", "/", space, "a", "Ｂ" and "１" are refused. Where keeps their
                       ' order, so the string equality checks the exact set.
                       Assert.Equal("0123456789.-" & vbBack, New String(("0123456789.-+*/ aＢ１" & vbBack).Where(Function(c) Takes(boxes(0), c)).ToArray()))

                       ' Focuses box start and sends Enter as the key press of character 13, other
                       ' keys as a key down. It returns the index of the box that then has focus,
                       ' or -1 when none has.
                       Dim moves = Function(start As Integer, key As Keys) As Integer
                                       boxes(start).Focus()
                                       If key = Keys.Enter Then Takes(boxes(start), ChrW(13)) Else KeyDown(boxes(start), key)
                                       Ui.Settle()
                                       Return Array.FindIndex(boxes, Function(b) b.Focused)
                                   End Function
                       ' Enter and Down go to the next box and wrap from 9 to 0. Up goes to the
                       ' previous box, from 9 to 8, but stays on 0 instead of wrapping.
                       Assert.Equal(4, moves(3, Keys.Enter))
                       Assert.Equal(0, moves(9, Keys.Enter))
                       Assert.Equal(4, moves(3, Keys.Down))
                       Assert.Equal(0, moves(9, Keys.Down))
                       Assert.Equal(2, moves(3, Keys.Up))
                       Assert.Equal(8, moves(9, Keys.Up))
                       Assert.Equal(0, moves(0, Keys.Up))
                   Next
                   CloseAll()
               End Sub)
    End Sub

    <Fact>
    Public Sub ValuesAreAppliedToTheFormula()
        Ui.Run(Sub()
                   Dim main = Start(daysAgo:=1)
                   Messages.Clear()
                   main.Command24.PerformClick()
                   ' With 基本式 Text13 still empty, Command24 only shows this message.
                   Assert.Equal({"計算式を入力してください。"}, Messages)

                   main.Text13.Text = "Ａ×Ｂ＋Ｃ"
                   main.Text14(0).Text = "2"
                   main.Text14(1).Text = "3"
                   main.Text14(2).Text = "4"
                   main.Text1.Text = "1"
                   ' With "Cancel" queued in Replies, the confirmation is declined and Text1 keeps
                   ' "1".
                   Replies.Enqueue("Cancel")
                   main.Command24.PerformClick()
                   Assert.Equal("1", main.Text1.Text)

                   main.Command24.PerformClick()
                   ' Without a queued reply the click goes through, replacing each letter in
                   ' Text13 by its Text14 value: with Ａ=2, Ｂ=3 and Ｃ=4, 2×3＋4 computes to 10.
                   Assert.Equal("2×3＋4", main.Text1.Text)
                   main.Combo1.Text = ""
                   main.Command2.PerformClick()
                   Assert.Equal("10", main.Text3.Text)
                   CloseAll()
               End Sub)
    End Sub

    <Fact>
    Public Sub ClearEmptiesTheChosenBoxesAfterAsking()
        Ui.Run(Sub()
                   Dim main = Start(daysAgo:=1)
                   ' Fills the values with 0 to 9 and the names with 10 to 19, so every box is
                   ' non-empty before each clear.
                   Dim fill = Sub()
                                  For i = 0 To 9
                                      main.Text14(i).Text = CStr(i)
                                      Names(main)(i).Text = CStr(i + 10)
                                  Next
                              End Sub
                   Dim cleared = Function(boxes As TextBox()) boxes.All(Function(b) b.Text = "")
                   Dim untouched = Function(boxes As TextBox()) boxes.All(Function(b) b.Text <> "")

                   fill()
                   main.Check13.Checked = False
                   main.Check14.Checked = False
                   Messages.Clear()
                   main.Command30.PerformClick()
                   ' With neither Check13 nor Check14 checked, the click only asks for a range and
                   ' clears nothing.
                   Assert.Equal({"クリアする範囲を選択して下さい。"}, Messages)
                   Assert.True(untouched(main.Text14) AndAlso untouched(Names(main)))

                   ' Check13 selects the name boxes. A declined confirmation keeps them, and the
                   ' next click clears them and leaves the values.
                   main.Check13.Checked = True
                   Replies.Enqueue("Cancel")
                   main.Command30.PerformClick()
                   Assert.True(untouched(Names(main)))
                   main.Command30.PerformClick()
                   Assert.True(cleared(Names(main)) AndAlso untouched(main.Text14))

                   fill()
                   main.Check13.Checked = False
                   ' Check14 alone clears only the value boxes; with both checked, both sets are
                   ' cleared.
                   main.Check14.Checked = True
                   main.Command30.PerformClick()
                   Assert.True(cleared(main.Text14) AndAlso untouched(Names(main)))

                   fill()
                   main.Check13.Checked = True
                   main.Command30.PerformClick()
                   Assert.True(cleared(main.Text14) AndAlso cleared(Names(main)))
                   CloseAll()
               End Sub)
    End Sub

    <Fact>
    Public Sub ChangeFormatsEveryValueWithTheDigits()
        Ui.Run(Sub()
                   Dim main = Start(daysAgo:=1)
                   main.Text14(0).Text = "1234.5"
                   main.Text14(1).Text = "2"
                   main.Combo7.Text = "3"
                   main.Check11.Checked = True
                   main.Command25.PerformClick()
                   ' Command25 formats every non-empty value with the Combo7 digits, and Check11
                   ' adds thousands separators. With 3 digits, 1234.5 becomes "1,234.500", 2
                   ' becomes "2.000", and an empty box stays empty.
                   Assert.Equal({"1,234.500", "2.000", ""}, {main.Text14(0).Text, main.Text14(1).Text, main.Text14(2).Text})

                   main.Text14(0).Text = "1234.5"
                   main.Check11.Checked = False
                   main.Command25.PerformClick()
                   ' Without Check11 the digits still apply, but no separator is inserted.
                   Assert.Equal("1234.500", main.Text14(0).Text)

                   main.Combo7.Text = ""
                   Messages.Clear()
                   main.Command25.PerformClick()
                   ' An empty digit count stops the formatting with this message.
                   Assert.Equal({"数値を入力してください。"}, Messages)
                   CloseAll()
               End Sub)
    End Sub

End Class
