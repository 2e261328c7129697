' Handlers for the main form's buttons and key events: two combo boxes accept only typed digits,
' keypad buttons insert text at the caret, other buttons move the caret or delete one character,
' and some buttons clear groups of fields after an OK/Cancel prompt. Check4 and Check5 decide
' which box receives keypad edits and caret moves: Text13 when Check4 is checked, otherwise Text1
' when Check5 is checked, and nothing when neither is. Loading, saving, applying data and rounding
' are passed on to susiki and Acad_Func after local checks and confirmation.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Windows.Forms.DataFormats
Imports System.Drawing.Color
Imports System

Partial Friend Class Form1
    Inherits System.Windows.Forms.Form

#Region "Windows フォーム デザイナで生成されたコード "
#End Region

    ''' <summary>
    ''' Only character codes 48 to 57 (the digits 0 to 9) get through: "5" (53) is kept, while "a"
    ''' (97) or Backspace (8) is replaced by Chr(0) and marked handled, so it never reaches the box.
    ''' </summary>
    Private Sub Combo1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Combo1.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If (KeyAscii < 48 Or KeyAscii > 57) Then KeyAscii = 0
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then eventArgs.Handled = True
    End Sub


    ''' <summary>
    ''' Same digit-only filter for Combo7, whose text Command25 needs as a digit count before
    ''' rounding.
    ''' </summary>
    Private Sub Combo7_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Combo7.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If (KeyAscii < 48 Or KeyAscii > 57) Then KeyAscii = 0
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then eventArgs.Handled = True
    End Sub

    Public Sub ヘルプ()
        ' Opens help.htm from the folder the program started in, using the shell's default handler
        ' for that file type.
        Diagnostics.Process.Start(Application.StartupPath & "\" & "help.htm")
    End Sub

    Private Sub Command21_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command21.Click
        susiki.yomi()
    End Sub

    Private Sub Command23_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command23.Click
        susiki.数式保存()
    End Sub

    Private Sub Command24_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command24.Click

        ' Stops early when the formula box Text13 is empty, so susiki.データ入力 only runs when there
        ' is formula text.
        If Text13.Text = "" Then
            MsgBox("計算式を入力してください。")
            Exit Sub
        End If

        ' The box offers only OK and Cancel, so "not Cancel" means the user pressed OK.
        If MsgBox("データを計算式に反映します。よろしいですか？", vbOKCancel Or vbQuestion) <> vbCancel Then
            susiki.データ入力()
        End If

    End Sub

    Private Sub Command25_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command25.Click

        ' Only emptiness is checked here; the KeyPress filter above is what keeps typed input to
        ' digits.
        If Combo7.Text = "" Then
            MsgBox("数値を入力してください。")
            Exit Sub
        End If

        If MsgBox("全データの表示桁数を変更します。よろしいですか？", vbOKCancel Or vbQuestion) <> vbCancel Then
            Call Acad_Func.丸め()
        End If

    End Sub

    ''' <summary>
    ''' There is no Handles clause, so this runs only when it is attached to the Command26 buttons
    ''' at run time. The loop finds the clicked button's index by comparing eventSender with each
    ''' element; if none matches, n stays 0.
    ''' </summary>
    Private Sub Command26_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Dim i As Integer
        Dim n As Short
        Dim code As Object
        For i = 0 To Command26.Length - 1
            If Command26(i).Equals(eventSender) Then n = i
        Next i
        ' Index to text: 0 to 9 give that digit, 11 gives ".", 12 to 21 give the full-width
        ' letters Ａ to Ｊ, and 23 gives ","; for example, button 13 gives "Ｂ". Indexes 10 and 22
        ' match no branch and leave code as Nothing.
        If n = 0 Then
            code = "0"
        ElseIf n = 1 Then
            code = "1"
        ElseIf n = 2 Then
            code = "2"
        ElseIf n = 3 Then
            code = "3"
        ElseIf n = 4 Then
            code = "4"
        ElseIf n = 5 Then
            code = "5"
        ElseIf n = 6 Then
            code = "6"
        ElseIf n = 7 Then
            code = "7"
        ElseIf n = 8 Then
            code = "8"
        ElseIf n = 9 Then
            code = "9"
        ElseIf n = 11 Then
            code = "."
        ElseIf n = 12 Then
            code = "Ａ"
        ElseIf n = 13 Then
            code = "Ｂ"
        ElseIf n = 14 Then
            code = "Ｃ"
        ElseIf n = 15 Then
            code = "Ｄ"
        ElseIf n = 16 Then
            code = "Ｅ"
        ElseIf n = 17 Then
            code = "Ｆ"
        ElseIf n = 18 Then
            code = "Ｇ"
        ElseIf n = 19 Then
            code = "Ｈ"
        ElseIf n = 20 Then
            code = "Ｉ"
        ElseIf n = 21 Then
            code = "Ｊ"
        ElseIf n = 23 Then
            code = ","
        End If
        ' Setting SelectedText inserts at the caret and replaces any selection; refocusing lets
        ' typing continue in the same box.
        If Check4.CheckState = System.Windows.Forms.CheckState.Checked Then
            Text13.SelectedText = code
            Text13.Focus()
        ElseIf Check5.CheckState = System.Windows.Forms.CheckState.Checked Then
            Text1.SelectedText = code
            Text1.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Works as backspace: it selects the one character before the caret and replaces it with empty
    ''' text. Example: in "12+3" with the caret at 3, the start becomes 2 and "+" is removed, giving
    ''' "123". At position 0 the start stays 0, so the character after the caret is deleted instead.
    ''' </summary>
    Private Sub Command27_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command27.Click
        If Check4.CheckState = System.Windows.Forms.CheckState.Checked Then
            Dim p As Object
            p = Text13.SelectionStart
            If p = 0 Then
                Text13.SelectionStart = p
            Else
                Text13.SelectionStart = p - 1
            End If
            Text13.SelectionLength = 1
            Text13.SelectedText = ""
            Text13.Focus()
        ElseIf Check5.CheckState = System.Windows.Forms.CheckState.Checked Then
            Dim p As Object
            p = Text1.SelectionStart
            If p = 0 Then
                Text1.SelectionStart = p
            Else
                Text1.SelectionStart = p - 1
            End If
            Text1.SelectionLength = 1
            Text1.SelectedText = ""
            Text1.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Empties Text1 to Text4, Text13, Combo2 and Text9 only after OK, then returns focus to
    ''' whichever input box Check4 or Check5 selects.
    ''' </summary>
    Private Sub Command28_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command28.Click
        If MsgBox("「基本式・計算式・答え・単位」をクリアします。" & vbCr & "よろしいですか？" _
                    , vbOKCancel Or vbQuestion) <> vbCancel Then
            Text1.Text = ""
            Text2.Text = ""
            Text3.Text = ""
            Text13.Text = ""
            Text4.Text = ""
            Combo2.Text = ""
            Text9.Text = ""
            If Check4.CheckState = System.Windows.Forms.CheckState.Checked Then
                Text13.Focus()
            ElseIf Check5.CheckState = System.Windows.Forms.CheckState.Checked Then
                Text1.Focus()
            End If
            Exit Sub
        End If
    End Sub

    Private Sub Command29_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command29.Click
        ' Shows Form2 without blocking, so this form stays usable.
        Form2.Show()
    End Sub

    Private Sub Command30_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command30.Click
        ' Check13 chooses the name boxes Text23 and Check14 chooses the input-data boxes Text14.
        ' Neither checked gives a warning, one checked clears indexes 0 to 9 of that array, and
        ' both clears both. Each clear asks first, and Cancel leaves everything unchanged. An
        ' indeterminate check state matches no branch, so nothing happens.
        If Check13.CheckState = System.Windows.Forms.CheckState.Unchecked And Check14.CheckState = System.Windows.Forms.CheckState.Unchecked Then
            MsgBox("クリアする範囲を選択して下さい。")
            Exit Sub
        ElseIf Check13.CheckState = System.Windows.Forms.CheckState.Unchecked And Check14.CheckState = System.Windows.Forms.CheckState.Checked Then
            Dim Msg As Object
            Msg = MsgBox("すべての入力データをクリアします。よろしいですか？", vbOKCancel Or vbQuestion)
            If Msg = vbCancel Then
                Exit Sub
            End If
            '入力データ
            Text14(0).Text = ""
            Text14(1).Text = ""
            Text14(2).Text = ""
            Text14(3).Text = ""
            Text14(4).Text = ""
            Text14(5).Text = ""
            Text14(6).Text = ""
            Text14(7).Text = ""
            Text14(8).Text = ""
            Text14(9).Text = ""
        ElseIf Check13.CheckState = System.Windows.Forms.CheckState.Checked And Check14.CheckState = System.Windows.Forms.CheckState.Unchecked Then
            Dim Msg As Object
            Msg = MsgBox("すべての名称をクリアします。よろしいですか？", vbOKCancel Or vbQuestion)
            If Msg = vbCancel Then
                Exit Sub
            End If
            '名称
            Text23(0).Text = ""
            Text23(1).Text = ""
            Text23(2).Text = ""
            Text23(3).Text = ""
            Text23(4).Text = ""
            Text23(5).Text = ""
            Text23(6).Text = ""
            Text23(7).Text = ""
            Text23(8).Text = ""
            Text23(9).Text = ""
        ElseIf Check13.CheckState = System.Windows.Forms.CheckState.Checked And Check14.CheckState = System.Windows.Forms.CheckState.Checked Then
            Dim Msg As Object
            Msg = MsgBox("すべての「名称」と「入力データ」をクリアします。" & vbCr & "よろしいですか？", vbOKCancel Or vbQuestion)
            If Msg = vbCancel Then
                Exit Sub
            End If
            Text14(0).Text = ""
            Text14(1).Text = ""
            Text14(2).Text = ""
            Text14(3).Text = ""
            Text14(4).Text = ""
            Text14(5).Text = ""
            Text14(6).Text = ""
            Text14(7).Text = ""
            Text14(8).Text = ""
            Text14(9).Text = ""
            Text23(0).Text = ""
            Text23(1).Text = ""
            Text23(2).Text = ""
            Text23(3).Text = ""
            Text23(4).Text = ""
            Text23(5).Text = ""
            Text23(6).Text = ""
            Text23(7).Text = ""
            Text23(8).Text = ""
            Text23(9).Text = ""
        End If
    End Sub

    Private Sub Command36_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command36.Click
        ヘルプ()
    End Sub


    ''' <summary>
    ''' Moves the caret one place left without deleting anything; at position 0 it stays where it
    ''' is.
    ''' </summary>
    Private Sub Command38_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command38.Click
        If Check4.CheckState = System.Windows.Forms.CheckState.Checked Then
            Dim p As Object
            p = Text13.SelectionStart
            If p = 0 Then
                Text13.SelectionStart = p
            Else
                Text13.SelectionStart = p - 1
            End If
            Text13.Focus()
        ElseIf Check5.CheckState = System.Windows.Forms.CheckState.Checked Then
            Dim p As Object
            p = Text1.SelectionStart
            If p = 0 Then
                Text1.SelectionStart = p
            Else
                Text1.SelectionStart = p - 1
            End If
            Text1.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Moves the caret one place right. Only an empty box is checked, not whether the caret is
    ''' already at the end of the text.
    ''' </summary>
    Private Sub Command39_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command39.Click
        If Check4.CheckState = System.Windows.Forms.CheckState.Checked Then
            Dim p As Object
            p = Text13.SelectionStart
            If Len(Text13.Text) = 0 Then
                Text13.SelectionStart = p
            Else
                Text13.SelectionStart = p + 1
            End If
            Text13.Focus()
        ElseIf Check5.CheckState = System.Windows.Forms.CheckState.Checked Then
            Dim p As Object
            p = Text1.SelectionStart
            If Len(Text1.Text) = 0 Then
                Text1.SelectionStart = p
            Else
                Text1.SelectionStart = p + 1
            End If
            Text1.Focus()
        End If
    End Sub
End Class
