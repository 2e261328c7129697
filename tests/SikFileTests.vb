''' <summary>基本式書出 (Command23) and 基本式読込 (Command21): base formulas in .sik files.</summary>
Public Class SikFileTests

    ''' <summary>
    ''' Each call creates an empty folder with a random name under the temp path, so one test's
    ''' files never meet another's.
    ''' </summary>
    Private Shared Function NewFolder() As String
        Dim folder = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())
        IO.Directory.CreateDirectory(folder)
        Return folder
    End Function

    <Fact>
    Public Sub SavedBaseFormulaLoadsBack()
        Ui.Run(Sub()
                   Dim path = IO.Path.Combine(NewFolder(), "床面積.sik")
                   Dim main = Start(daysAgo:=1)
                   main.Text13.Text = "Ａ×Ｂ＋Ｃ"
                   main._Text23_0.Text = "1.5"
                   main._Text23_1.Text = "2"
                   main._Text23_2.Text = "-3"
                   ' The Ui timer types the queued path into the save dialog's name box and
                   ' presses Save.
                   Replies.Enqueue(path)
                   main.Command23.PerformClick()
                   Assert.True(IO.File.Exists(path))
                   CloseAll()

                   ' The file is read into a form started after CloseAll, so the checks below test
                   ' the load rather than the values typed above.
                   main = Start(daysAgo:=1)
                   Replies.Enqueue(path)
                   main.Command21.PerformClick()
                   Assert.Equal("Ａ×Ｂ＋Ｃ", main.Text13.Text)
                   ' The boxes never filled before saving come back empty, and Label9 takes the
                   ' file name without its extension: 床面積.sik gives 床面積.
                   Assert.Equal({"1.5", "2", "-3", "", ""}, {main._Text23_0.Text, main._Text23_1.Text, main._Text23_2.Text, main._Text23_3.Text, main._Text23_9.Text})
                   Assert.Equal("床面積", main.Label9.Text)
                   CloseAll()
               End Sub)
    End Sub

    <Fact>
    Public Sub SaveThatCannotBeWrittenSaysSo()
        Ui.Run(Sub()
                   Dim main = Start(daysAgo:=1)
                   main.Text13.Text = "Ａ＋Ｂ"
                   ' Clearing drops any startup message, so Messages holds only what the failed
                   ' save shows.
                   Messages.Clear()
                   ' No file can be created under /proc, so the save fails and exactly one message
                   ' box is expected.
                   Replies.Enqueue("/proc/床面積.sik")
                   main.Command23.PerformClick()
                   Assert.Equal({"予期せぬエラーが発生しました、データ保存を中断します。" & vbCr & "ご迷惑をおかけして申し訳ございません。"}, Messages)
                   CloseAll()
               End Sub)
    End Sub

    <Fact>
    Public Sub FileWithSomeKeysLeavesTheOtherBoxes()
        Ui.Run(Sub()
                   Dim path = IO.Path.Combine(NewFolder(), "part.sik")
                   Dim main = Start(daysAgo:=1)
                   main.Text13.Text = "Ａ＋Ｂ"
                   main._Text23_0.Text = "5"
                   main._Text23_1.Text = "0"
                   main._Text23_9.Text = "7"
                   ' The file holds only the Ｂ and メモ lines, in UTF-8 without a byte-order mark.
                   ' After loading, Ｂ's box takes 8, while the formula, the first box (5) and
                   ' _Text23_9 (7) keep their values.
                   IO.File.WriteAllLines(path, {"Ｂ=8", "メモ=9"}, New Text.UTF8Encoding(False))
                   Replies.Enqueue(path)
                   main.Command21.PerformClick()
                   Assert.Equal("Ａ＋Ｂ", main.Text13.Text)
                   Assert.Equal({"5", "8", "7"}, {main._Text23_0.Text, main._Text23_1.Text, main._Text23_9.Text})
                   CloseAll()
               End Sub)
    End Sub

    <Fact>
    Public Sub CancellingTheOpenDialogChangesNothing()
        Ui.Run(Sub()
                   Dim main = Start(daysAgo:=1)
                   main.Text13.Text = "Ａ"
                   main.Label9.Text = ""
                   ' This reply presses Cancel in the open dialog. An empty queue afterwards shows
                   ' the dialog took it, and the unchanged boxes show nothing loaded.
                   Replies.Enqueue("Cancel")
                   main.Command21.PerformClick()
                   Assert.Equal("Ａ", main.Text13.Text)
                   Assert.Equal("", main.Label9.Text)
                   Assert.Empty(Replies)
                   CloseAll()
               End Sub)
    End Sub

End Class
