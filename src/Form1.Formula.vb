' Form logic for a formula calculator. Load runs a password routine, quits if another copy of the
' process is running, and creates an empty script file beside the executable, which FormClosed
' deletes. It also gathers the numbered button and text box controls into arrays with shared
' handlers. Check5 and Check4 record whether Text1 or Text13 receives input. Option18/Option19 and
' the Enter handlers keep those flags in step, and every insert button writes its token into
' whichever box is flagged. Command2 passes Text1 to 数式 for Text3/Text4, with optional rounding
' and number formatting, and passes it to 作図文字 for Text2.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports LT_CALC2.susiki
Partial Friend Class Form1
	Inherits System.Windows.Forms.Form
	
	
	'------------------------------------
	'起動時に設定ファイル読み込み
	'------------------------------------
	Private Sub Form1_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		'パスワード解除
		File.pass_Siyo()
		
		'2重起動のhチェック
		
		If UBound(System.Diagnostics.Process.GetProcessesByName(System.Diagnostics.Process.GetCurrentProcess.ProcessName)) > 0 Then
			' GetProcessesByName includes this process, so an upper bound above 0 means at least
			' two matches. End stops the program at once, so nothing else in Load runs.
			MsgBox("すでに起動しています")
			End
		End If
		
		'autocadコミットファイル作成
		With CreateObject("Scripting.FileSystemObject")
			' Creates the script file in the executable's folder and closes it at once, leaving it
			' empty. FormClosed deletes the same path, so both places must build the name the same
			' way.
			.CreateTextFile(My.Application.Info.DirectoryPath & "\" & "数式作図.scr").Close()
		End With
		
		'バージョン
		Me.Text = "LT_CALC2 Ver" & My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision
		'Command26コントロール配列生成（左手)（大数式入力）
		Command26 = New Button(23) {}
		' New Button(23) gives indexes 0 through 23, which is 24 slots. Each slot must be filled
		' before the loop below attaches the shared Click handler, or AddHandler would meet
		' Nothing.
		Command26(0) = _Command26_0
		Command26(1) = _Command26_1
		Command26(2) = _Command26_2
		Command26(3) = _Command26_3
		Command26(4) = _Command26_4
		Command26(5) = _Command26_5
		Command26(6) = _Command26_6
		Command26(7) = _Command26_7
		Command26(8) = _Command26_8
		Command26(9) = _Command26_9
		Command26(10) = _Command26_10
		Command26(11) = _Command26_11
		Command26(12) = _Command26_12
		Command26(13) = _Command26_13
		Command26(14) = _Command26_14
		Command26(15) = _Command26_15
		Command26(16) = _Command26_16
		Command26(17) = _Command26_17
		Command26(18) = _Command26_18
		Command26(19) = _Command26_19
		Command26(20) = _Command26_20
		Command26(21) = _Command26_21
		Command26(22) = _Command26_22
		Command26(23) = _Command26_23
		For i = 0 To Command26.Length - 1
			AddHandler Command26(i).Click, AddressOf Command26_Click
		Next i
		
		' Text14 holds 10 boxes. Their order here is the order the KeyPress and KeyDown handlers
		' use to move focus, including the wrap between index 9 and index 0.
		Text14 = New TextBox(9) {}
		Text14(0) = _Text14_0
		Text14(1) = _Text14_1
		Text14(2) = _Text14_2
		Text14(3) = _Text14_3
		Text14(4) = _Text14_4
		Text14(5) = _Text14_5
		Text14(6) = _Text14_6
		Text14(7) = _Text14_7
		Text14(8) = _Text14_8
		Text14(9) = _Text14_9
		For i = 0 To Text14.Length - 1
			AddHandler Text14(i).KeyPress, AddressOf Text14_KeyPress
			AddHandler Text14(i).KeyDown, AddressOf Text14_KeyDown
		Next i
		' Text23 follows the same 10-slot layout and navigation rules as Text14.
		Text23 = New TextBox(9) {}
		Text23(0) = _Text23_0
		Text23(1) = _Text23_1
		Text23(2) = _Text23_2
		Text23(3) = _Text23_3
		Text23(4) = _Text23_4
		Text23(5) = _Text23_5
		Text23(6) = _Text23_6
		Text23(7) = _Text23_7
		Text23(8) = _Text23_8
		Text23(9) = _Text23_9
		For i = 0 To Text23.Length - 1
			AddHandler Text23(i).KeyPress, AddressOf Text23_KeyPress
			AddHandler Text23(i).KeyDown, AddressOf Text23_KeyDown
		Next i
	End Sub
	
	'考察用**********************************************************************
	Private Sub Combo2_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combo2.SelectedIndexChanged
		' Whenever the Combo2 selection changes, Text9 is refreshed from 作図文字.
		Text9.Text = 作図文字(Combo2.Text)
	End Sub
	
	'計算ボタン↓
	Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
		' Both locals are Object, so under Option Strict Off the checks below compare Combo1's
		' text against numbers through late-bound conversion.
		Dim 変換後 As Object
		Dim 桁数 As Object
		桁数 = Combo1.Text
		' With an empty input, no output box changes.
		If Text1.Text = "" Then Exit Sub
		変換後 = Text1.Text
		' A blank Combo1 means no rounding. This branch exits before the Combo7/Check11 formatting
		' block, so that formatting applies only when a digit count is given.
		If 桁数 = "" Then
			Text3.Text = 数式(変換後)
			Text4.Text = Text3.Text
			Text2.Text = 作図文字(Text1.Text)
			Text1.Focus()
			Exit Sub
		ElseIf IsNumeric(桁数) = False OrElse 桁数 < 0 OrElse 桁数 > 15 Then
			MsgBox("丸める値は正の数値を入力してください。")
			Exit Sub
		End If
		
		'丸める
		If 桁数 <> "" Then
			
			'丸める
			桁数 = CDbl(桁数)
			' AwayFromZero makes a midpoint round outward. For example, 2.5 with 0 digits gives 3,
			' where the default to-even mode would give 2.
			Text3.Text = Math.Round(数式(変換後), 桁数, MidpointRounding.AwayFromZero)
			Text4.Text = Text3.Text
			
			Text2.Text = 作図文字(Text1.Text)
			Text1.Focus()
		End If
		
		
		
		
		'結果部コンボ変更時
		'Check11　CheckBox
		If IsNumeric(Combo7.Text) And Check11.CheckState = System.Windows.Forms.CheckState.Checked Then
			Dim temp As Double
			Dim temp2 As Object
			Dim i As Integer
			' Reads back the rounded text just written. The Format call below therefore works on
			' the rounded number.
			temp = CDbl(Text3.Text)
			If Check11.CheckState = System.Windows.Forms.CheckState.Checked Then
				If Val(Me.Combo7.Text) <> 0 Then
					Dim str_comma As String = ""
					' Adds one "0" per requested decimal place. For example, Combo7 = 3 builds
					' "#,##0.000", which shows 12345.6789 as "12,345.679".
					For i = 0 To (Val(Me.Combo7.Text) - 1)
						str_comma = str_comma & "0"
					Next
					temp2 = "#,##0." & str_comma
					
				Else
					' Zero decimals gives a thousands-separated integer pattern, so 1234567 shows
					' as "1,234,567".
					temp2 = "#,##0"
					
				End If
			Else
				If Val(Me.Combo7.Text) <> 0 Then
					Dim str_comma As String = ""
					For i = 0 To (Val(Me.Combo7.Text) - 1)
						str_comma = str_comma & "0"
					Next
					temp2 = "#0." & str_comma
					
				Else
					temp2 = "#0"
					
				End If
			End If
			' Text3 is overwritten with the formatted string, and Text4 copies it, so both boxes
			' show the separators.
			Text3.Text = Format(temp, CStr(temp2))
			Text4.Text = Text3.Text
			Text2.Text = 作図文字(Text1.Text)
			Text1.Focus()
		End If
	End Sub
	
	'フォームクローズ
	Private Sub Form1_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		' Closing the main form also closes Form2 through its default instance.
		Form2.Close()
		'scr用ファイル削除(gcodeで作っているため)
		With CreateObject("Scripting.FileSystemObject")
			' Removes the empty script file that Load created, looking it up in the same folder
			' under the same name.
			.getFile(My.Application.Info.DirectoryPath & "\" & "数式作図.scr")
			.DeleteFile(My.Application.Info.DirectoryPath & "\" & "数式作図.scr")
		End With
	End Sub
	
	'計算選択
	Private Sub Option18_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option18.CheckedChanged
		' eventSender is Object, so .Checked is resolved late. Selecting Option18 routes the
		' insert buttons to Text1 and moves the caret there.
		If eventSender.Checked Then
			Check5.CheckState = System.Windows.Forms.CheckState.Checked
			Check4.CheckState = System.Windows.Forms.CheckState.Unchecked
			Text1.Focus()
		End If
	End Sub
	
	'結果選択
	Private Sub Option19_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option19.CheckedChanged
		' Selecting Option19 routes the insert buttons to Text13 and focuses it.
		If eventSender.Checked Then
			Check4.CheckState = System.Windows.Forms.CheckState.Checked
			Check5.CheckState = System.Windows.Forms.CheckState.Unchecked
			Text13.Focus()
		End If
	End Sub
	
	''' <summary>
	''' Entering Text13 by any means switches the target flags to Text13. Setting Option19 fires its
	''' CheckedChanged handler only if the option was not already checked.
	''' </summary>
	Private Sub Text13_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text13.Enter
		Check4.CheckState = System.Windows.Forms.CheckState.Checked
		Check5.CheckState = System.Windows.Forms.CheckState.Unchecked
		Option19.Checked = True
	End Sub
	
	''' <summary>
	''' Entering Text1 mirrors Text13_Enter: Text1 becomes the target and Option18 is selected.
	''' </summary>
	Private Sub Text1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text1.Enter
		Check5.CheckState = System.Windows.Forms.CheckState.Checked
		Check4.CheckState = System.Windows.Forms.CheckState.Unchecked
		Option18.Checked = True
	End Sub
	
	'Text14の数値以外を入力不可に?
	Private Sub Text14_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
		' Only digits, backspace, "." and "-" get through. Enter is outside that set and is marked
		' handled too, but the focus move below still runs.
		If (e.KeyChar < "0"c Or e.KeyChar > "9"c) And e.KeyChar <> vbBack And e.KeyChar <> "." And e.KeyChar <> "-" Then
			e.Handled = True
		End If
		If e.KeyChar = Chr(13) Then
			Dim num2 As Short
			Dim j As Integer
			' Finds the sender's position by scanning the array.
			For j = 0 To Text14.Length - 1
				If Text14(j).Equals(eventSender) Then num2 = CShort(j)
			Next j
			' Enter in the last box wraps around: 9 becomes -1, so index 0 gets focus.
			If num2 = 9 Then
				num2 = -1
			End If
			Text14(num2 + 1).Focus()
		End If
	End Sub
	
	'Text14でのキー押下
	Private Sub Text14_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs)
		Dim KeyCode As Integer
		Dim num2 As Short
		KeyCode = eventArgs.KeyCode
		For j = 0 To Text14.Length - 1
			If Text14(j).Equals(eventSender) Then num2 = CShort(j)
		Next j
		
		' The same -1 mapping makes Down from box 9 focus box 0. Up from box 0 does nothing, and
		' Up from box 9 maps back to 9 and focuses box 8.
		If num2 = 9 Then
			num2 = -1
		End If
		
		Select Case KeyCode
			Case System.Windows.Forms.Keys.Up
				If num2 = 0 Then Exit Sub
				If num2 = -1 Then num2 = 9
				Text14(num2 - 1).Focus()
			Case System.Windows.Forms.Keys.Down
				Text14(num2 + 1).Focus()
		End Select
	End Sub
	
	'Text23の数値以外を入力不可に?
	Private Sub Text23_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
		' Uses the same key filter and Enter wrap-around as Text14, applied to the Text23 array.
		If (e.KeyChar < "0"c Or e.KeyChar > "9"c) And e.KeyChar <> vbBack And e.KeyChar <> "." And e.KeyChar <> "-" Then
			e.Handled = True
		End If
		If e.KeyChar = Chr(13) Then
			Dim num2 As Short
			Dim j As Integer
			For j = 0 To Text23.Length - 1
				If Text23(j).Equals(eventSender) Then num2 = CShort(j)
			Next j
			If num2 = 9 Then
				num2 = -1
			End If
			Text23(num2 + 1).Focus()
		End If
	End Sub
	
	'Text23でのキー押下
	Private Sub Text23_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs)
		Dim KeyCode As Integer
		Dim num2 As Short
		KeyCode = eventArgs.KeyCode
		For j = 0 To Text23.Length - 1
			If Text23(j).Equals(eventSender) Then num2 = CShort(j)
		Next j
		
		' Up/Down navigation matches Text14: Down wraps from 9 to 0, and Up stops at 0.
		If num2 = 9 Then
			num2 = -1
		End If
		
		Select Case KeyCode
			Case System.Windows.Forms.Keys.Up
				If num2 = 0 Then Exit Sub
				If num2 = -1 Then num2 = 9
				Text23(num2 - 1).Focus()
			Case System.Windows.Forms.Keys.Down
				Text23(num2 + 1).Focus()
		End Select
	End Sub
	
	'+入力
	Private Sub Command5_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command5.Click
		' Check4 (Text13) is tested first. If neither flag is set, nothing is inserted.
		' SelectedText replaces any current selection with a full-width plus.
		If Check4.CheckState = System.Windows.Forms.CheckState.Checked Then
			Text13.SelectedText = "＋"
			Text13.Focus()
		ElseIf Check5.CheckState = System.Windows.Forms.CheckState.Checked Then 
			Text1.SelectedText = "＋"
			Text1.Focus()
		End If
	End Sub
	
	'SIN入力
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		Dim h As Object
		If Check4.CheckState = System.Windows.Forms.CheckState.Checked Then
			If Option2.Checked Then
				' The degree-minute-second template "sin(°'\")" is 8 characters long. The caret
				' lands after it, and stepping back 4 puts it just after "(". For example, 8 − 4 =
				' 4.
				Text13.SelectedText = "sin(°'"")"
				h = Text13.SelectionStart
				Text13.SelectionStart = h - 4
			ElseIf Option1.Checked Then 
				' The degrees-only template "sin(°)" is 6 characters long, so stepping back 2 also
				' leaves the caret right after "(". If neither Option1 nor Option2 is selected,
				' nothing is inserted but focus still moves.
				Text13.SelectedText = "sin(°)"
				h = Text13.SelectionStart
				Text13.SelectionStart = h - 2
			End If
			Text13.Focus()
		ElseIf Check5.CheckState = System.Windows.Forms.CheckState.Checked Then 
			If Option2.Checked Then
				Text1.SelectedText = "sin(°'"")"
				h = Text1.SelectionStart
				Text1.SelectionStart = h - 4
			ElseIf Option1.Checked Then 
				Text1.SelectedText = "sin(°)"
				h = Text1.SelectionStart
				Text1.SelectionStart = h - 2
			End If
			Text1.Focus()
		End If
	End Sub
	
	Private Sub Text24_KeyPress(ByRef KeyAscii As Short)
		MsgBox(KeyAscii)
	End Sub
	

	''' <summary>
	''' Inserts a half-width slash into the flagged box.
	''' </summary>
	Private Sub スラッシュ_Click(sender As Object, e As EventArgs) Handles スラッシュ.Click
		If Check4.CheckState = System.Windows.Forms.CheckState.Checked Then
			Text13.SelectedText = "/"
			Text13.Focus()
		ElseIf Check5.CheckState = System.Windows.Forms.CheckState.Checked Then 
			Text1.SelectedText = "/"
			Text1.Focus()
		End If
	End Sub

	''' <summary>
	''' Cosine follows the same template lengths and caret offsets as the sine button.
	''' </summary>
	Private Sub コサイン_Click(sender As Object, e As EventArgs) Handles コサイン.Click
		'cos()
		Dim h As Object
		If Check4.CheckState = System.Windows.Forms.CheckState.Checked Then
			If Option2.Checked Then
				Text13.SelectedText = "cos(°'"")"
				h = Text13.SelectionStart
				Text13.SelectionStart = h - 4
			ElseIf Option1.Checked Then 
				Text13.SelectedText = "cos(°)"
				h = Text13.SelectionStart
				Text13.SelectionStart = h - 2
			End If
			Text13.Focus()
		ElseIf Check5.CheckState = System.Windows.Forms.CheckState.Checked Then 
			If Option2.Checked Then
				Text1.SelectedText = "cos(°'"")"
				h = Text1.SelectionStart
				Text1.SelectionStart = h - 4
			ElseIf Option1.Checked Then 
				Text1.SelectedText = "cos(°)"
				h = Text1.SelectionStart
				Text1.SelectionStart = h - 2
			End If
			Text1.Focus()
		End If
	End Sub

	''' <summary>
	''' Tangent uses the same 8- or 6-character templates, stepping back 4 or 2 to place the caret
	''' after "(".
	''' </summary>
	Private Sub Command7_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command7.Click
		Dim h As Object
		If Check4.CheckState = System.Windows.Forms.CheckState.Checked Then
			If Option2.Checked Then
				Text13.SelectedText = "tan(°'"")"
				h = Text13.SelectionStart
				Text13.SelectionStart = h - 4
			ElseIf Option1.Checked Then 
				Text13.SelectedText = "tan(°)"
				h = Text13.SelectionStart
				Text13.SelectionStart = h - 2
			End If
			Text13.Focus()
		ElseIf Check5.CheckState = System.Windows.Forms.CheckState.Checked Then 
			If Option2.Checked Then
				Text1.SelectedText = "tan(°'"")"
				h = Text1.SelectionStart
				Text1.SelectionStart = h - 4
			ElseIf Option1.Checked Then 
				Text1.SelectedText = "tan(°)"
				h = Text1.SelectionStart
				Text1.SelectionStart = h - 2
			End If
			Text1.Focus()
		End If
	End Sub
	
	'逆関数
	Private Sub Command8_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command8.Click
		' The inverse-function template ends in "()". Stepping back 1 leaves the caret between the
		' empty parentheses, ready for the argument.
		Dim h As Object
		If Check4.CheckState = System.Windows.Forms.CheckState.Checked Then
			Text13.SelectedText = "sin^(-1)()"
			Text13.Focus()
			h = Text13.SelectionStart
			Text13.SelectionStart = h - 1
		ElseIf Check5.CheckState = System.Windows.Forms.CheckState.Checked Then 
			Text1.SelectedText = "sin^(-1)()"
			Text1.Focus()
			h = Text1.SelectionStart
			Text1.SelectionStart = h - 1
		End If
	End Sub
	
	'逆関数
	Private Sub Command9_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command9.Click
		' Inverse cosine uses the same one-step caret placement as inverse sine.
		Dim h As Object
		If Check4.CheckState = System.Windows.Forms.CheckState.Checked Then
			Text13.SelectedText = "cos^(-1)()"
			Text13.Focus()
			h = Text13.SelectionStart
			Text13.SelectionStart = h - 1
		ElseIf Check5.CheckState = System.Windows.Forms.CheckState.Checked Then 
			Text1.SelectedText = "cos^(-1)()"
			Text1.Focus()
			h = Text1.SelectionStart
			Text1.SelectionStart = h - 1
		End If
	End Sub
	
	'逆関数
	Private Sub Command10_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command10.Click
		' Inverse tangent uses the same one-step caret placement.
		Dim h As Object
		If Check4.CheckState = System.Windows.Forms.CheckState.Checked Then
			Text13.SelectedText = "tan^(-1)()"
			Text13.Focus()
			h = Text13.SelectionStart
			Text13.SelectionStart = h - 1
		ElseIf Check5.CheckState = System.Windows.Forms.CheckState.Checked Then 
			Text1.SelectedText = "tan^(-1)()"
			Text1.Focus()
			h = Text1.SelectionStart
			Text1.SelectionStart = h - 1
		End If
	End Sub

	''' <summary>
	''' Inserts the single π character with no caret adjustment.
	''' </summary>
	Private Sub パイ_Click(sender As Object, e As EventArgs) Handles パイ.Click
		If Check4.CheckState = System.Windows.Forms.CheckState.Checked Then
			Text13.SelectedText = "π"
			Text13.Focus()
		ElseIf Check5.CheckState = System.Windows.Forms.CheckState.Checked Then 
			Text1.SelectedText = "π"
			Text1.Focus()
		End If
	End Sub

	'ルート
	Private Sub ルート_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ルート.Click
		' The caret ends up inside "√()", so the next typed text becomes the radicand.
		Dim h As Object
		If Check4.CheckState = System.Windows.Forms.CheckState.Checked Then
			Text13.SelectedText = "√()"
			Text13.Focus()
			h = Text13.SelectionStart
			Text13.SelectionStart = h - 1
		ElseIf Check5.CheckState = System.Windows.Forms.CheckState.Checked Then 
			Text1.SelectedText = "√()"
			Text1.Focus()
			h = Text1.SelectionStart
			Text1.SelectionStart = h - 1
		End If
	End Sub
	
	'下付き
	Private Sub 下付き_Click(sender As Object, e As EventArgs) Handles 下付き.Click
		Dim h As Object
		If Check4.CheckState = System.Windows.Forms.CheckState.Checked Then
			' The subscript template "_()" leaves the caret inside the parentheses.
			Text13.SelectedText = "_()"
			Text13.Focus()
			h = Text13.SelectionStart
			Text13.SelectionStart = h - 1
		ElseIf Check5.CheckState = System.Windows.Forms.CheckState.Checked Then
			Text1.SelectedText = "_()"
			Text1.Focus()
			h = Text1.SelectionStart
			Text1.SelectionStart = h - 1
		End If
	End Sub

	'割る
	Private Sub 割る_Click(sender As Object, e As EventArgs) Handles 割る.Click
		If Check4.CheckState = System.Windows.Forms.CheckState.Checked Then
			' The full-width division sign is inserted as one character.
			Text13.SelectedText = "÷"
			Text13.Focus()
		ElseIf Check5.CheckState = System.Windows.Forms.CheckState.Checked Then
			Text1.SelectedText = "÷"
			Text1.Focus()
		End If
	End Sub

	Private Sub かける_Click(sender As Object, e As EventArgs) Handles かける.Click
		'かける
		If Check4.CheckState = System.Windows.Forms.CheckState.Checked Then
			' Inserts the full-width multiplication sign into the flagged box.
			Text13.SelectedText = "×"
			Text13.Focus()
		ElseIf Check5.CheckState = System.Windows.Forms.CheckState.Checked Then
			Text1.SelectedText = "×"
			Text1.Focus()
		End If

	End Sub

	Private Sub マイナス_Click(sender As Object, e As EventArgs) Handles マイナス.Click
		If Check4.CheckState = System.Windows.Forms.CheckState.Checked Then
			' Inserts a full-width minus, which is a different character from the half-width "-"
			' the Text14/Text23 filters allow.
			Text13.SelectedText = "－"
			Text13.Focus()
		ElseIf Check5.CheckState = System.Windows.Forms.CheckState.Checked Then
			Text1.SelectedText = "－"
			Text1.Focus()
		End If

	End Sub

	'小カッコ
	Private Sub 小カッコ_Click(sender As Object, e As EventArgs) Handles 小カッコ.Click
		Dim h As Object
		If Check4.CheckState = System.Windows.Forms.CheckState.Checked Then
			' An empty pair of parentheses is inserted with the caret placed between them.
			Text13.SelectedText = "()"
			Text13.Focus()
			h = Text13.SelectionStart
			Text13.SelectionStart = h - 1
		ElseIf Check5.CheckState = System.Windows.Forms.CheckState.Checked Then
			Text1.SelectedText = "()"
			Text1.Focus()
			h = Text1.SelectionStart
			Text1.SelectionStart = h - 1
		End If

	End Sub

	'上付き
	Private Sub 上付き_Click(sender As Object, e As EventArgs) Handles 上付き.Click
		Dim h As Object
		If Check4.CheckState = System.Windows.Forms.CheckState.Checked Then
			' The superscript template "^()" puts the caret inside, so the typed exponent lands in
			' the parentheses.
			Text13.SelectedText = "^()"
			Text13.Focus()
			h = Text13.SelectionStart
			Text13.SelectionStart = h - 1
		ElseIf Check5.CheckState = System.Windows.Forms.CheckState.Checked Then
			Text1.SelectedText = "^()"
			Text1.Focus()
			h = Text1.SelectionStart
			Text1.SelectionStart = h - 1
		End If

	End Sub

	'大カッコ
	Private Sub 大カッコ_Click(sender As Object, e As EventArgs) Handles 大カッコ.Click
		Dim h As Object
		If Check4.CheckState = System.Windows.Forms.CheckState.Checked Then
			' Square brackets follow the same pattern: the pair is inserted and the caret steps
			' back 1 between them.
			Text13.SelectedText = "[]"
			Text13.Focus()
			h = Text13.SelectionStart
			Text13.SelectionStart = h - 1
		ElseIf Check5.CheckState = System.Windows.Forms.CheckState.Checked Then
			Text1.SelectedText = "[]"
			Text1.Focus()
			h = Text1.SelectionStart
			Text1.SelectionStart = h - 1
		End If

	End Sub

End Class
