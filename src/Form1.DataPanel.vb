' Handles the main form's button and link events. These insert a full-width brace pair into one of
' two text boxes, pick a drawing layout and then call Acad_Func.GetAcadData, open a web page,
' exit, show a parts dialog, and widen or narrow the form. The layout buttons pass their choice
' only by which _Option17_n button is checked, so each one sets that option before GetAcadData
' runs.
Option Strict Off
Option Explicit On
Imports System.Math
Imports VB = Microsoft.VisualBasic
Imports System.Windows.Forms

Partial Friend Class Form1
    Inherits System.Windows.Forms.Form

	''' <summary>
	''' Inserts the brace pair into Text13 when Check4 is checked, otherwise into Text1 when Check5
	''' is checked. Check4 wins if both are checked, and nothing happens if neither is.
	''' </summary>
	Private Sub 中カッコ_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 中カッコ.Click
		Dim a As Object
		If Check4.CheckState = System.Windows.Forms.CheckState.Checked Then
			Text13.SelectedText = "｛｝"
			Text13.Focus()
			' After SelectedText replaces the selection, the caret sits just past the inserted
			' pair. Stepping back one puts it between the braces: a caret at 5 moves to 7 after
			' the insertion, then back to 6. The Object arithmetic relies on Option Strict Off.
			a = Text13.SelectionStart
			Text13.SelectionStart = a - 1
		ElseIf Check5.CheckState = System.Windows.Forms.CheckState.Checked Then 
			Text1.SelectedText = "｛｝"
			Text1.Focus()
			a = Text1.SelectionStart
			Text1.SelectionStart = a - 1
		End If
	End Sub

	''' <summary>
	''' Command6 through Command19 follow one pattern: check one _Option17_n button, then call
	''' GetAcadData, which must see that selection. Command6 selects index 0.
	''' </summary>
	Private Sub Command6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Command6.Click
		' ---↓↓↓[Retuen Dialog] 20150731↓↓↓---
		_Option17_0.Checked = True
		Acad_Func.GetAcadData()
		' ---↑↑↑[Retuen Dialog] 20150731↓↓↓---
	End Sub
	'A4新規作成
	Private Sub Command11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Command11.Click
		' ---↓↓↓[Retuen Dialog] 20150731↓↓↓---
		_Option17_1.Checked = True
		Acad_Func.GetAcadData()
		' ---↑↑↑[Retuen Dialog] 20150731↓↓↓---
	End Sub
	'A4矩計図＆詳細図
	Private Sub Command12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Command12.Click
		' ---↓↓↓[Retuen Dialog] 20150731↓↓↓---
		_Option17_2.Checked = True
		Acad_Func.GetAcadData()
		' ---↑↑↑[Retuen Dialog] 20150731↓↓↓---
	End Sub
	'A4伏図＆詳細図
	Private Sub Command13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Command13.Click
		' ---↓↓↓[Retuen Dialog] 20150731↓↓↓---
		_Option17_3.Checked = True
		Acad_Func.GetAcadData()
		' ---↑↑↑[Retuen Dialog] 20150731↓↓↓---
	End Sub
	'A4矩計図
	Private Sub Command14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Command14.Click
		' ---↓↓↓[Retuen Dialog] 20150731↓↓↓---
		_Option17_4.Checked = True
		Acad_Func.GetAcadData()
		' ---↑↑↑[Retuen Dialog] 20150731↓↓↓---
	End Sub
	'A4伏図
	Private Sub Command15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Command15.Click
		' ---↓↓↓[Retuen Dialog] 20150731↓↓↓---
		_Option17_5.Checked = True
		Acad_Func.GetAcadData()
		' ---↑↑↑[Retuen Dialog] 20150731↓↓↓---
	End Sub
	'A4詳細図
	Private Sub Command16_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Command16.Click
		' ---↓↓↓[Retuen Dialog] 20150731↓↓↓---
		_Option17_6.Checked = True
		Acad_Func.GetAcadData()
		' ---↑↑↑[Retuen Dialog] 20150731↓↓↓---
	End Sub
	'A3新規作成
	Private Sub Command17_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Command17.Click
		' ---↓↓↓[Retuen Dialog] 20150731↓↓↓---
		_Option17_7.Checked = True
		Acad_Func.GetAcadData()
		' ---↑↑↑[Retuen Dialog] 20150731↓↓↓---
	End Sub
	'A3矩計図＆詳細図
	Private Sub Command18_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Command18.Click
		' ---↓↓↓[Retuen Dialog] 20150731↓↓↓---
		_Option17_8.Checked = True
		Acad_Func.GetAcadData()
		' ---↑↑↑[Retuen Dialog] 20150731↓↓↓---
	End Sub
	'A3伏図＆詳細図
	Private Sub Command19_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Command19.Click
		' ---↓↓↓[Retuen Dialog] 20150731↓↓↓---
		_Option17_9.Checked = True
		Acad_Func.GetAcadData()
		' ---↑↑↑[Retuen Dialog] 20150731↓↓↓---
	End Sub

	Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
		LinkLabel1.LinkVisited = True
		' Opens the page with the system's default handler for web links, then returns without
		' waiting.
		Diagnostics.Process.Start("http://www.company.example/")
	End Sub

	''' <summary>
	''' Application.Exit closes every open form and ends the application, not just this form.
	''' </summary>
	Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
		'計算終了
		Application.Exit()
	End Sub

	Private Sub Cmd_Part_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cmd_Part.Click
		'表示パーツ選択
		'最前面機能
		TopMost = False
		' TopMost is cleared first so this form cannot stay above Dialog1, which Show opens
		' modelessly, returning at once.
		Dialog1.Show()
	End Sub

	''' <summary>
	''' The button caption doubles as the open or closed state. Opening sets the form to
	''' Panel_Size2's width and closing sets it to Panel_Size1's. Any other caption leaves both the
	''' caption and the width unchanged.
	''' </summary>
	Private Sub Cmd_Data_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cmd_Data.Click
		'計算書パーツ設定
		If Cmd_Data.Text = "データ入力開く" Then
			Cmd_Data.Text = "データ入力閉じる"
			Me.Width = Panel_Size2.Width
		ElseIf Cmd_Data.Text = "データ入力閉じる" Then 
			Cmd_Data.Text = "データ入力開く"
			Me.Width = Panel_Size1.Width
		End If
	End Sub
End Class
