' Reads one measurement from a running AutoCAD session and writes it into a text box on Form1.
' GetAcadData checks that AutoCAD and a drawing are open, then calls one of GetArea, GetLeng,
' GetText or GetDist, depending on which Form1 option is checked. Each of these sends a command,
' then parses the returned number or string out of the text history. GetAcadData then scales the
' result according to Form2's options and formats it to Combo7's decimal places. 丸め applies the
' same formatting again to all ten Text14 boxes.
Option Explicit On
Option Strict On

Module Acad_Func
    Public Const SW_SHOWNORMAL As Short = 1

    Public GetData As String
    ''' <summary>
    ''' Shared failure flag: each Get function resets it to False on entry and sets it True when
    ''' parsing or the command fails. GetAcadData reads it after the call.
    ''' </summary>
    Public ErrData As Boolean = False
    Public P2_DIST As Double
    Public cancel1 As Integer

    Private DType As Integer

    ''' <summary>
    ''' Nothing is written to Form1 unless the fetch succeeds, yields a non-empty value and, for the
    ''' string option, a numeric one.
    ''' </summary>
    Public Sub GetAcadData()
        Dim Data As String = ""

        com_Acad()

        If Acad.procName = "" Then
            MessageBox.Show("AutoCADが起動していません", "警告", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        If Acad.dwgName = "" Then
            MessageBox.Show("図面が開かれていません。", "警告", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        On Error GoTo ErrorHandler

        ' The first checked option of Option13 to Option16 wins. If none is checked, Data stays
        ' empty and the "could not import" message is shown.
        Select Case True
            Case Form1.Option13.Checked '領域
                Data = GetArea()

            Case Form1.Option14.Checked '長さ
                Data = GetLeng()

            Case Form1.Option15.Checked '文字列
                Data = GetText()

            Case Form1.Option16.Checked '距離
                Data = GetDist()
            Case Else

                Data = ""
        End Select

        ' When ErrData is True, control skips this block and falls straight into ErrorHandler, so
        ' a failed fetch shows the unexpected-error message.
        If ErrData = False Then

            If Data = "" Then
                Form1.TopMost = True
                MessageBox.Show("取り込みができませんでした。")
                Exit Sub
            End If
            If Form1.Option15.Checked = True And IsNumeric(Data) = False Then
                Form1.TopMost = True
                MessageBox.Show("数値を選択してください。")
                Exit Sub
            End If
            ' Lengths, distances and text values scale by a single factor, while areas scale by
            ' its square. For example, with Option1 and Option3 a length of 2500 becomes 2.5, and
            ' an area of 2500000 becomes 2.5.
            If Form1.Option13.Checked = False Then
                If Form2.Option1.Checked = True And Form2.Option4.Checked Then
                    Data = CStr(CDbl(Data) * 1)

                ElseIf Form2.Option1.Checked = True And Form2.Option3.Checked Then
                    Data = CStr(CDbl(Data) * 0.001)

                ElseIf Form2.Option2.Checked = True And Form2.Option4.Checked Then
                    Data = CStr(CDbl(Data) * 1000)

                ElseIf Form2.Option2.Checked = True And Form2.Option3.Checked Then
                    Data = CStr(CDbl(Data) * 1)

                End If
            Else
                If Form1.Option13.Checked Then

                    If Form2.Option1.Checked = True And Form2.Option4.Checked Then
                        Data = CStr(CDbl(Data) * 1)

                    ElseIf Form2.Option1.Checked = True And Form2.Option3.Checked Then
                        Data = CStr(CDbl(Data) * 0.001 * 0.001)

                    ElseIf Form2.Option2.Checked = True And Form2.Option4.Checked Then
                        Data = CStr(CDbl(Data) * 1000 * 1000)

                    ElseIf Form2.Option2.Checked = True And Form2.Option3.Checked Then
                        Data = CStr(CDbl(Data) * 1)

                    End If
                End If
            End If

            '図面のデータを丸める
            With Form1
                If Form2.Check2.CheckState = System.Windows.Forms.CheckState.Checked Then
                    Dim Zeros As String, FormatM As String, i As Integer
                    ' CDbl raises on non-numeric Data, which reaches ErrorHandler. Only the area
                    ' option can get here unchecked for numeric content, since the string option
                    ' was tested above.
                    Dim tData As Object = CDbl(Data)

                    ' Combo7 gives the number of decimal places. For example, "2" builds Zeros
                    ' "00" and the format "#,##0.00", so 12345.678 becomes "12,345.68". A value of
                    ' 0 or non-numeric text gives Val 0 and a whole-number format.
                    If .Check11.CheckState = System.Windows.Forms.CheckState.Checked Then
                        If Val(.Combo7.Text) <> 0 Then
                            Zeros = ""
                            For i = 0 To CInt(Val(.Combo7.Text) - 1)
                                Zeros = Zeros & "0"
                            Next
                            FormatM = "#,##0." & Zeros
                        Else
                            FormatM = "#,##0"
                        End If
                    Else
                        If Val(.Combo7.Text) <> 0 Then
                            Zeros = ""
                            For i = 0 To CInt(Val(.Combo7.Text) - 1)
                                Zeros = Zeros & "0"
                            Next
                            FormatM = "#0." & Zeros
                        Else
                            FormatM = "#0"
                        End If
                    End If
                    Data = Format(tData, FormatM)
                    If .Check11.CheckState = System.Windows.Forms.CheckState.Unchecked Then
                        'カンマ区切り無し
                        Data = Replace(Data, ",", "")
                    End If
                End If
            End With

            ' The result goes to the Text14 box whose matching Option17 button is checked. If no
            ' button is checked, the value is dropped silently.
            With Form1
                If ._Option17_0.Checked Then
                    ._Text14_0.Text = Data
                ElseIf ._Option17_1.Checked Then
                    ._Text14_1.Text = Data
                ElseIf ._Option17_2.Checked Then
                    ._Text14_2.Text = Data
                ElseIf ._Option17_3.Checked Then
                    ._Text14_3.Text = Data
                ElseIf ._Option17_4.Checked Then
                    ._Text14_4.Text = Data
                ElseIf ._Option17_5.Checked Then
                    ._Text14_5.Text = Data
                ElseIf ._Option17_6.Checked Then
                    ._Text14_6.Text = Data
                ElseIf ._Option17_7.Checked Then
                    ._Text14_7.Text = Data
                ElseIf ._Option17_8.Checked Then
                    ._Text14_8.Text = Data
                ElseIf ._Option17_9.Checked Then
                    ._Text14_9.Text = Data
                End If
            End With
            Form1.TopMost = True
            Exit Sub
        End If
ErrorHandler:
        Beep()
        Form1.TopMost = True
        MessageBox.Show("予期せぬエラーが発生しました、データ取得を中断します。" & vbCr & "ご迷惑をおかけして申し訳ございません。", "エラーが発生しました", MessageBoxButtons.OK, MessageBoxIcon.Question)
    End Sub

    ''' <summary>
    ''' Sends AREA O and returns the number that follows the label 領域 or 面積 in the history. It
    ''' returns "" when the prompt is not idle or CommandWaited reports 2 or more.
    ''' </summary>
    Public Function GetArea() As String
        On Error GoTo ErrorHandler

        Dim ADA As String = ""
        Dim ii As Integer = 0

        ErrData = False

        GetArea = ""

        AppActivate(Acad.proId)
        send_Esc()

        GetCommand()

        ' Both full-width and half-width katakana forms of the idle prompt are accepted.
        If CommandText = "コマンド: " Or CommandText = "ｺﾏﾝﾄﾞ: " Then
            send_Com("AREA O")
        Else
            Beep()
            MsgBox("AutoCADが起動していないかコマンド実行中です", vbQuestion, "AutoCAD起動確認")
            Exit Function
        End If

        If CommandWaited() >= 2 Then Exit Function

        GetTextHist()

        ' Everything from the last AREA echo onward is kept, so older output in the history is
        ' never parsed.
        If TextHist.LastIndexOf("AREA") >= 0 Then
            ii = TextHist.LastIndexOf("AREA")
            ADA = Right(TextHist, Len(TextHist) - ii)
            'Errデータの判定
            If ADA.LastIndexOf("領域") >= 0 Then
                ii = ADA.LastIndexOf("領域")
                ' This cuts off the two-character label and one more character. Split then takes
                ' the second space-separated token, and Val turns a non-numeric token into 0.
                ADA = Right(ADA, Len(ADA) - (ii + 3))
                GetArea = CStr(Val(ADA.Split(" "c)(1)))
            ElseIf ADA.LastIndexOf("面積") >= 0 Then
                ii = ADA.LastIndexOf("面積")
                ADA = Right(ADA, Len(ADA) - (ii + 3))
                GetArea = CStr(Val(ADA.Split(" "c)(1)))
            End If
        Else
            ErrData = True
        End If
        send_Esc()
        Exit Function

ErrorHandler:
        ErrData = True
        send_Esc()
    End Function

    ''' <summary>
    ''' Runs LIST and pulls the content of a picked MTEXT or TEXT entity from the listing.
    ''' </summary>
    Public Function GetText() As String
        On Error GoTo ErrorHandler
        Dim ADA As String = ""
        Dim ii As Integer = 0

        ErrData = False

        GetText = ""
        Dim ii1 As Integer = 0
        Dim ii2 As Integer = 0

        AppActivate(Acad.proId)

        send_Esc()
        GetCommand()

        If CommandText = "コマンド: " Or CommandText = "ｺﾏﾝﾄﾞ: " Then
            send_Com("LIST")
        Else
            Beep()
            MsgBox("AutoCADが起動していないかコマンド実行中です", vbQuestion, "AutoCAD起動確認")
            Exit Function
        End If
        If CommandWaited() >= 2 Then Exit Function

        GetTextHist()

        If TextHist.LastIndexOf("LIST") >= 0 Then
            ii = TextHist.LastIndexOf("LIST")
            ADA = Right(TextHist, Len(TextHist) - ii)
            '文字列 MTEXT検査
            ii1 = InStrRev(ADA, "MTEXT")
            ii2 = InStrRev(ADA, " TEXT")

            ' Whichever of MTEXT and " TEXT" occurs later in the listing decides the parser. The
            ' leading space keeps " TEXT" from matching inside "MTEXT".
            If ii1 = 0 And ii2 = 0 Then
                GetText = ""
            ElseIf ii1 > ii2 Then
                ii = ii1
                ADA = Right(ADA, Len(ADA) - ii)
                'Errデータの判定
                If ADA.LastIndexOf("内容") >= 0 Then
                    ii = ADA.LastIndexOf("内容")
                    ADA = Right(ADA, Len(ADA) - (ii + 3))
                    GetText = Trim(ADA)
                    ' The \P and \X codes inside MTEXT content are removed so that the caller's
                    ' numeric check sees plain characters.
                    If InStr(GetText, "\P") > 0 Then
                        GetText = Replace(GetText, "\P", "")
                    End If
                    If InStr(GetText, "\X") > 0 Then
                        GetText = Replace(GetText, "\X", "")
                    End If
                End If
            Else
                ii = ii2
                ADA = Right(ADA, Len(ADA) - ii)
                'Errデータの判定
                If ADA.LastIndexOf("文字") >= 0 Then
                    ii = ADA.LastIndexOf("文字")
                    ADA = Right(ADA, Len(ADA) - (ii + 3))
                    ' The TEXT value ends where 回転角度 begins. If that word is absent, InStr returns
                    ' 0, Left receives -1 and raises, and the handler sets ErrData.
                    ii2 = InStr(ADA, "回転角度") - 1
                    ADA = Left(ADA, ii2)
                    GetText = Trim(ADA)
                End If
            End If

        Else
            ErrData = True
        End If

        send_Com("GRAPHSCR")

        send_Esc()
        Exit Function
ErrorHandler:
        ErrData = True
        send_Esc()
    End Function

    ''' <summary>
    ''' Starts LENGTHEN and polls the history until a 現在の長さ line appears, then returns the number
    ''' after it.
    ''' </summary>
    Public Function GetLeng() As String
        On Error GoTo ErrorHandler
        Dim ADA As String = ""
        Dim ii As Integer = 0

        ErrData = False

        GetLeng = ""

        AppActivate(Acad.proId)
        send_Esc()

        GetCommand()

        If CommandText = "コマンド: " Or CommandText = "ｺﾏﾝﾄﾞ: " Then
            send_Com("LENGTHEN")
        Else
            Beep()
            MsgBox("AutoCADが起動していないかコマンド実行中です", vbQuestion, "AutoCAD起動確認")
            Exit Function
        End If

        GetTextHist()

        GetCommand()

        If TextHist.LastIndexOf("LENGTHEN") >= 0 Then
            ' The loop re-reads the history every 100 ms. It stops when the idle prompt returns or
            ' when the length line is found, so a finished command without that line leaves the
            ' result "".
            Do Until CommandText = "コマンド: " Or CommandText = "ｺﾏﾝﾄﾞ: "
                Threading.Thread.Sleep(100)
                GetTextHist()
                ii = TextHist.LastIndexOf("LENGTHEN")
                ADA = Right(TextHist, Len(TextHist) - ii)
                'Errデータの判定
                If ADA.LastIndexOf("現在の長さ") >= 0 Then
                    ii = ADA.LastIndexOf("現在の長さ")
                    ADA = Right(ADA, Len(ADA) - ii)
                    GetLeng = CStr(Val(ADA.Split(" "c)(1)))
                    Exit Do
                End If
                GetCommand()
            Loop
        Else
            ErrData = True
        End If

        send_Esc()
        Exit Function
ErrorHandler:
        ErrData = True
        send_Esc()

    End Function

    ''' <summary>
    ''' Runs DIST and reads the value between "長さ =" and "XY平面の角度" from the last 180 characters of
    ''' history.
    ''' </summary>
    Public Function GetDist() As String
        On Error GoTo ErrorHandler
        ErrData = False

        GetDist = ""

        AppActivate(Acad.proId)
        send_Esc()

        GetCommand()
        If CommandText = "コマンド: " Or CommandText = "ｺﾏﾝﾄﾞ: " Then
            send_Com("DIST")
        Else
            Beep()
            MsgBox("AutoCADが起動していないかコマンド実行中です", vbQuestion, "AutoCAD起動確認")
            Exit Function
        End If

        If CommandWaited() >= 2 Then
        Else
            GetTextHist()
            ' If the history ends at the first-point prompt, or at both point prompts with nothing
            ' after them, this is treated as no pick and ErrData is set. The 8 and 18 are the
            ' lengths of those prompt strings.
            If Right(TextHist, 8) = "1 点目を指定:" Or Right(TextHist, 18) = "1 点目を指定:  2 点目を指定:" Then
                ErrData = True
                Exit Function
            Else
                ErrData = False
                ' If "長さ =" is missing, index (1) raises, and the handler sets ErrData and sends
                ' Escape.
                GetDist = CStr(CDbl(Trim(CStr(Val(Split(Split(Right(TextHist, 180), "長さ =")(1), "XY平面の角度")(0))))))
                Exit Function
            End If
        End If
ErrorHandler:
        ErrData = True
        send_Esc()
    End Function

    ''' <summary>
    ''' Reformats every non-empty Text14 box with the Combo7 and Check11 settings, using the same
    ''' pattern rules as GetAcadData. It has no error handler, so a box holding non-numeric text
    ''' makes CDbl raise to the caller.
    ''' </summary>
    Public Sub 丸め()
        Dim ii As Integer
        For ii = 0 To 9
            If Form1.Text14(ii).Text <> "" Then
                Dim Zeros As String, FormatM As String, i As Integer
                Dim tData As Object = CDbl(Form1.Text14(ii).Text)

                If Form1.Check11.CheckState = System.Windows.Forms.CheckState.Checked Then
                    If Val(Form1.Combo7.Text) <> 0 Then
                        Zeros = ""
                        For i = 0 To CInt(Val(Form1.Combo7.Text) - 1)
                            Zeros = Zeros & "0"
                        Next
                        FormatM = "#,##0." & Zeros
                    Else
                        FormatM = "#,##0"
                    End If
                Else
                    If Val(Form1.Combo7.Text) <> 0 Then
                        Zeros = ""
                        For i = 0 To CInt(Val(Form1.Combo7.Text) - 1)
                            Zeros = Zeros & "0"
                        Next
                        FormatM = "#0." & Zeros
                    Else
                        FormatM = "#0"
                    End If
                End If

                ' Format uses the same rounding as in GetAcadData. Repeating it on already
                ' formatted text only changes the number of decimals.
                Form1.Text14(ii).Text = Format(tData, FormatM)
            End If
        Next
    End Sub
End Module
