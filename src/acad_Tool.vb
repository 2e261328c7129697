' Drives a running CAD program from outside by finding its process and typing command-line text
' into it through Windows WM_COPYDATA messages. com_Acad must run first: it fills the shared Acad
' record, and send_Com and send_Esc read its window handle and version string to choose between an
' ANSI string block (versions below 17) and a pinned UTF-16 buffer (17 and later). CommandWaited
' and SelectWaited poll the prompt and history text every 100 ms to learn whether a command
' finished, was cancelled or is waiting for input. DXFout_S uses them to have the program write a
' DXF file beside this assembly, DxfExtract2 reads values for chosen group codes back out of that
' file, and GetVariable reads a named value off the prompt or history.
#Region "Imports"
Imports System.Text
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports Microsoft.Win32
#End Region

Module acad_Tool

#Region "Win32無変更入出力"
    ''' <summary>
    ''' 74 and 0 are the standard Windows message numbers for WM_COPYDATA and WM_NULL.
    ''' </summary>
    Public Const WM_COPYDATA As Integer = 74
    Public Const WM_NULL As Integer = 0

    ''' <summary>
    ''' Called through the ANSI entry point with the structure passed ByRef, so the String field of
    ''' COPYDATA reaches the receiver as a pointer to ANSI text; send_Msg and send_Esc_6 use it.
    ''' </summary>
    Declare Function SendMessage Lib "user32" Alias _
    "SendMessageA" (ByVal hWnd As Integer, ByVal wMsg As Integer, ByVal _
    wParam As Integer, ByRef lParam As COPYDATA) As Integer
    '   (it was necessary to pass string as pointer to pointer to COPYDATA structure)

    Declare Function PostMessage Lib "user32" Alias _
            "PostMessageA" (ByVal hWnd As Integer, ByVal wMsg As Integer, ByVal _
            wParam As Integer, ByVal lParam As Integer) As Integer

    ''' <summary>
    ''' Follows the field order of the Windows COPYDATASTRUCT: dwData is a tag (1 in every send
    ''' here), cbData the byte count of the text and lpdata the text.
    ''' </summary>
    Structure COPYDATA
        Dim dwData As Integer
        Dim cbData As Integer
        Dim lpdata As String
    End Structure
#End Region

#Region "AutoCAD Structure"
    ''' <summary>
    ''' Filled by com_Acad from the first matching process; passHwnd is the window that every send
    ''' routine targets, and ExeVer decides which message layout they use.
    ''' </summary>
    Structure acadType
        Dim proId As Integer
        Dim passHwnd As Integer
        Dim mainHWnd As Integer
        Dim procName As String
        Dim ExeVer As String
        Dim dwgName As String
        Dim mainTitle As String
        Dim VerNo As Single
    End Structure

    ''' <summary>
    ''' Shared state: send_Com, send_Esc and GetVariable read Acad.ExeVer and Acad.passHwnd, so
    ''' calling them before com_Acad has found a process fails on a Nothing ExeVer.
    ''' </summary>
    Public Acad As acadType

#End Region

#Region "AutoCAD Option"
    ''' <summary>
    ''' Same user32 entry point, but passing COPYDATA_7, whose fields are eight-byte Long values;
    ''' the caller supplies lpdata as a raw address.
    ''' </summary>
    Declare Function SendMessage_7 Lib "user32" Alias _
"SendMessageA" (ByVal hwnd As Integer, ByVal wMsg As Integer, ByVal _
 wParam As Integer, ByRef lParam As COPYDATA_7) As Long

    Public Structure COPYDATA_7
        Dim dwData As Long
        Dim cbData As Long
        Dim lpdata As Long
    End Structure
#End Region

#Region "AutoCADの検出"
    ''' <summary>
    ''' Walks the process list and stops at the first process named acad, aclt or acadlt; if none is
    ''' found, Acad keeps its previous contents.
    ''' </summary>
    Public Sub com_Acad()
        Dim proc As Process
        Dim procList() As Process
        procList = Process.GetProcesses()

        For Each proc In procList
            Select Case proc.ProcessName
                Case "acad"
                    Acad.passHwnd = proc.MainWindowHandle
                    Acad.procName = "acad"
                    Acad.ExeVer = proc.MainModule.FileVersionInfo.FileVersion
                    extDwg(proc.MainWindowTitle)
                    Acad.mainTitle = proc.MainWindowTitle
                    Acad.proId = proc.Id
                    Acad.VerNo = Val(Acad.ExeVer.Substring(1, 5))
                    ' Version 16 and above picks the newer text-window caption, lower versions the
                    ' older one; TextWindLen keeps its length.
                    If Val(Acad.VerNo) >= 16 Then
                        TextWindname = TextCaption
                    Else
                        TextWindname = TextCaptionOL
                    End If
                    TextWindLen = Len(TextWindname)
                    Exit For

                Case "aclt"
                    Acad.passHwnd = proc.MainWindowHandle
                    Acad.procName = "aclt"
                    Acad.ExeVer = proc.MainModule.FileVersionInfo.FileVersion
                    extDwg(proc.MainWindowTitle)
                    Acad.mainTitle = proc.MainWindowTitle
                    Acad.proId = proc.Id
                    Acad.VerNo = Val(Acad.ExeVer.Substring(1, 5))
                    If Val(Acad.VerNo) >= 16 Then
                        TextWindname = TextLTCaption
                    Else
                        TextWindname = TextLTCaptionOL
                    End If
                    TextWindLen = Len(TextWindname)
                    Exit For

                ' Unlike the other two branches, this one leaves VerNo unset and always takes the
                ' newer LT caption.
                Case "acadlt"
                    Acad.passHwnd = proc.MainWindowHandle
                    Acad.procName = "acadlt"
                    Acad.ExeVer = proc.MainModule.FileVersionInfo.FileVersion
                    extDwg(proc.MainWindowTitle)
                    Acad.mainTitle = proc.MainWindowTitle
                    Acad.proId = proc.Id

                    TextWindname = TextLTCaption
                    TextWindLen = Len(TextWindname)
                    Exit For

            End Select
        Next proc

        ' When the title held no bracketed drawing name, the history is read instead.
        If Acad.dwgName = "" Then
            GetTextHist()
        End If

    End Sub
#End Region

#Region "SendMessage Send To AutoCAD"
    '----------------------------------------------------------------------------
    '   AutoCADへのデータ送信
    '   (変更するので注意)
    '----------------------------------------------------------------------------


    Public Sub send_Msg(ByVal hWnd As Integer, ByRef strText As String)
        Dim temp As COPYDATA
        Dim Ret As Integer
        temp.dwData = 1
        ' vbCr ends the typed line as if Enter were pressed, and Chr(0) terminates the string for
        ' the receiver.
        temp.lpdata = strText & vbCr & Chr(0)
        ' cbData is the Shift_JIS byte count, e.g. "line" & vbCr & Chr(0) gives 6 bytes, while
        ' each full-width Japanese character counts 2.
        temp.cbData = LenB(temp.lpdata)

        ' SendMessage returns only after the target has handled the data; the WM_NULL post then
        ' queues an empty message to the same window.
        Ret = SendMessage(hWnd, WM_COPYDATA, 1, temp)
        Ret = PostMessage(hWnd, WM_NULL, 0, 0)

    End Sub
#End Region

#Region "SendMessage Send To AutoCAD 2017"
    '----------------------------------------------------------------------------
    '   AutoCADへのデータ送信
    '   (変更するので注意)
    '----------------------------------------------------------------------------

    'Option 7 - the 64-bit pointer, 64-bit count and pinned pointer
    Public Sub send_Msg_7(ByVal hWnd As Integer, ByRef strText As String)
        Dim temp As COPYDATA_7
        Dim Ret As Integer

        ' UTF-16 bytes with two NULs after the CR: "line" becomes 7 characters, so 14 bytes and
        ' cbData 14.
        Dim ByteArray() As Byte = Encoding.Unicode.GetBytes(strText & vbCr & Chr(0) & Chr(0))
        ' The buffer is pinned so its address stays valid while the receiver reads it; it is freed
        ' only after SendMessage has returned.
        Dim hBytes As Runtime.InteropServices.GCHandle = Runtime.InteropServices.GCHandle.Alloc(ByteArray, Runtime.InteropServices.GCHandleType.Pinned)
        Dim p As IntPtr = hBytes.AddrOfPinnedObject()

        temp.lpdata = CLng(p)
        temp.dwData = 1
        temp.cbData = UBound(ByteArray) - LBound(ByteArray) + 1

        Ret = CInt(SendMessage_7(hWnd, WM_COPYDATA, 1, temp))
        hBytes.Free()
        Ret = PostMessage(hWnd, WM_NULL, 0, 0)

    End Sub
#End Region

#Region "Send Command"
    '----------------------------------------------------------------------------
    '   コマンド実行
    '----------------------------------------------------------------------------

    Public Sub send_Com(ByRef strText As String)

        ' Compares the four characters after the first: "R17.1" gives "17.1", so the 64-bit layout
        ' is used; "R16.2" gives 16.2 and falls back to send_Msg.
        If Val(Acad.ExeVer.Substring(1, 4)) >= 17 Then
            send_Msg_7(Acad.passHwnd, strText)
        Else
            send_Msg(Acad.passHwnd, strText)
        End If

    End Sub
#End Region

#Region "Send ESC"
    '----------------------------------------------------------------------------
    '   ESC送信
    '----------------------------------------------------------------------------
    Public Sub send_Esc_6(ByVal hWnd As Integer)
        ' Sends the one control character Chr(3), NUL-terminated, with no CR, using the older ANSI
        ' layout.
        Dim temp As COPYDATA
        Dim Ret As Integer
        temp.dwData = 1
        temp.lpdata = Chr(3) & Chr(0)
        temp.cbData = LenB(temp.lpdata)

        Ret = SendMessage(hWnd, WM_COPYDATA, 1, temp)
        Ret = PostMessage(hWnd, WM_NULL, 0, 0)

    End Sub
    Public Sub send_Esc_7(ByVal hWnd As Integer)
        Dim temp As COPYDATA_7
        Dim Ret As Integer

        ' Same control character as send_Esc_6, encoded as UTF-16 with two NULs (6 bytes) for the
        ' 64-bit layout.
        Dim ByteArray() As Byte = Encoding.Unicode.GetBytes(Chr(3) & Chr(0) & Chr(0))
        Dim hBytes As Runtime.InteropServices.GCHandle = Runtime.InteropServices.GCHandle.Alloc(ByteArray, Runtime.InteropServices.GCHandleType.Pinned)
        Dim p As IntPtr = hBytes.AddrOfPinnedObject()

        temp.lpdata = CLng(p)
        temp.dwData = 1
        temp.cbData = UBound(ByteArray) - LBound(ByteArray) + 1

        Ret = CInt(SendMessage_7(hWnd, WM_COPYDATA, 1, temp))
        hBytes.Free()
        Ret = PostMessage(hWnd, WM_NULL, 0, 0)

    End Sub

    Public Sub send_Esc()

        ' Chooses the layout by the same version test as send_Com.
        If Val(Acad.ExeVer.Substring(1, 4)) >= 17 Then
            send_Esc_7(Acad.passHwnd)
        Else
            send_Esc_6(Acad.passHwnd)
        End If

    End Sub


#End Region

#Region "AutoCADコマンド待出"

    ''' <summary>
    ''' Byte length in Shift_JIS, used as cbData for the ANSI layout.
    ''' </summary>
    Function LenB(ByVal stTarget As String) As Integer
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function

    ''' <summary>
    ''' Takes the drawing name from a window title of the form "... [name]": the text after the
    ''' first "[" up to the next "]".
    ''' </summary>
    Public Function extDwg(ByVal strString As String) As Integer

        ' IndexOf > 0, so a "[" in the very first position counts as no bracket, and GetCommand is
        ' called instead.
        If strString.IndexOf("[") > 0 Then
            Dim sp() As String = strString.Split("[")
            Dim SPL() As String = sp(1).Split("]")
            Acad.dwgName = SPL(0)
        Else
            Call GetCommand()
        End If

    End Function


    '----------------------------------------
    'コマンド待出 ( Waited )
    '   戻り値(Integer)
    '       1-コマンド受付中（成功）
    '       2-キャンセル（コマンドは受付られず）
    '       3-オプション指定中
    '       0-その他（失敗）
    '
    '       ※Currency型数値の出力は比較できなくなる
    '       再度注意すること
    '----------------------------------------

    Function CommandWaited() As Integer
        ' Returns 1 at once when the prompt label is コマンド in either full- or half-width katakana;
        ' otherwise keeps polling until that label returns, then classifies the result from the
        ' history.
        Dim commName As String
        CommandWaited = 0
        Call GetCommand()

        ' The label is the text before the first ":", with leading blanks removed; text without a
        ' colon is used whole.
        commName = CommandText.Split(":")(0).TrimStart()

        If commName = "コマンド" Or commName = "ｺﾏﾝﾄﾞ" Then
            CommandWaited = 1
        Else
            CommandWaited = 0
            ' Loops every 100 ms for as long as the label differs from コマンド.
            While Not (commName = "コマンド" Or commName = "ｺﾏﾝﾄﾞ")
                System.Threading.Thread.Sleep(100)
                Call GetCommand()
                Dim commandName As String = CommandText.Split(":")(0).TrimStart()

                If commandName = "コマンド" Or commandName = "ｺﾏﾝﾄﾞ" Then
                    Call GetTextHist()
                    ' *キャンセル* is exactly 7 characters, so the last 7 characters of the history
                    ' show a cancel (2); a trailing ":" means an option prompt is open (3);
                    ' anything else counts as accepted (1).
                    Dim curHist As String = Strings.Right(TextHist, 7)
                    Dim quChar As String = Strings.Right(TextHist, 1)

                    If curHist = "*キャンセル*" Or curHist = "*ｷｬﾝｾﾙ*" Then
                        CommandWaited = 2
                        Exit While
                    ElseIf quChar = ":" Then
                        CommandWaited = 3
                        Exit While
                    Else
                        CommandWaited = 1
                        Exit While
                    End If
                Else
                    CommandWaited = 0
                End If
            End While
        End If

    End Function
#End Region

#Region "AutoCAD選択待出"
    '---------------------------------------------------
    '  選択待
    '---------------------------------------------------
    '----------------------------------------
    'オブジェクト選択待 ( selectWaited )
    '   結果(GetSelect)
    '       1-選択有り
    '       2-キャンセル
    '       3-selectのプロンプト待ち完了
    '       0-その他
    '
    '       ※Currency型数値の出力は比較できなくなる
    '       再度注意すること
    '----------------------------------------
    Public GetSelect As Integer
    ''' <summary>
    ''' Starts the select command and, only if the prompt then asks for objects, polls every 100 ms
    ''' until the コマンド label returns; the outcome is left in GetSelect, which stays 0 when the
    ''' select prompt never appears.
    ''' </summary>
    Function SelectWaited() As Integer
        Dim nowMess As String
        Dim commName As String
        Dim slcName As String
        Dim slcSubName As String
        Dim slcCancName As String
        Call send_Com("select")
        GetSelect = 0
        Call GetCommand()

        commName = CommandText.Split(":")(0).TrimStart()
        slcName = commName

        '-------------
        '選択待
        '-------------
        '  (Command Found)
        If commName = "オブジェクトを選択" Or commName = "ｵﾌﾞｼﾞｪｸﾄを選択" Then

            ' slcName starts as the select prompt, so the loop always runs at least once.
            While Not (slcName = "コマンド" Or slcName = "ｺﾏﾝﾄﾞ")
                System.Threading.Thread.Sleep(100)
                Call GetCommand()

                slcName = CommandText.Split(":")(0).TrimStart()

                If slcName = "コマンド" Or slcName = "ｺﾏﾝﾄﾞ" Then
                    Call GetTextHist()
                    ' The prompt is 10 characters long in full-width form and 12 in half-width form.
                    nowMess = Strings.Right(TextHist, If(Strings.Right(TextHist, 12) = "ｵﾌﾞｼﾞｪｸﾄを選択:", 12, 10))
                    slcCancName = Strings.Right(TextHist, 7)
                    ' These are the 6 characters before the prompt. "select" there means the
                    ' history ends with the prompt printed by the select command itself. At least
                    ' 6 characters of history are needed.
                    slcSubName = Strings.Right(TextHist, Len(nowMess) + 6).Substring(0, 6)

                    ' A history ending with the select prompt yields 3 when that prompt came
                    ' straight after "select", otherwise 1; a cancel tail yields 2.
                    If nowMess = "オブジェクトを選択:" Or nowMess = "ｵﾌﾞｼﾞｪｸﾄを選択:" Then
                        If slcSubName = "select" Then
                            GetSelect = 3 ' Wait Complete selectのprompt
                        Else
                            GetSelect = 1 '選択有り
                        End If

                    ElseIf slcCancName = "*キャンセル*" Or slcCancName = "*ｷｬﾝｾﾙ*" Then
                        GetSelect = 2 'キャンセル
                    Else
                        'その他、非選択続行
                        GetSelect = 0
                    End If
                End If

            End While


        End If

    End Function
#End Region

#Region "DXF-Out Mode"
    'DXFout_S から AutoCAD へ送るコマンド文字列
    Public SendText As String

    ''' <summary>
    ''' Writes a DXF file by typing the dxfout command; Opt picks the object option: "True" (after a
    ''' select that gave GetSelect 1), "Last", "before", "False" (All) or "NON" (no option).
    ''' </summary>
    Public Function DXFout_S(ByVal Ver As String, ByVal Opt As String, ByVal fig As Integer) As Integer
        ' The file lives beside the running assembly, and any earlier copy is deleted first, so
        ' DxfExtract2 never reads a stale export.
        Dim DXFpath As String = Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "\MK_Autofile.dxf"
        IO.File.Delete(DXFpath)
        Call CommandWaited()
        ' Nothing is sent unless the command line reports 1, an idle prompt that was not
        ' cancelled.
        If CommandWaited() = 1 Then

            Select Case Opt
                Case "True"
                    SelectWaited()
                    If GetSelect = 1 Then
                        ' Each vbCr ends one typed answer: expert and filedia are set to 2 and 0,
                        ' then dxfout gets the path, "v" with Ver, "o" with the object choice, an
                        ' empty input and fig; the second send resets expert and filedia to 0 and
                        ' 1.
                        SendText = "expert" & vbCr & "2" & vbCr & "filedia" & vbCr & "0" & vbCr & "dxfout" & vbCr & DXFpath & vbCr & "v" & vbCr & Ver & vbCr & "o" & vbCr & "p" & vbCr & vbCr & fig
                        send_Com(SendText)
                        SendText = "expert" & vbCr & "0" & vbCr & "filedia" & vbCr & "1"
                        send_Com(SendText)
                    Else
                        Beep()
                        MsgBox("オブジェクトが選択してありません？ ", vbQuestion + vbSystemModal, "選択の確認")
                        GetSelect = 0
                    End If
                Case "Last"
                    SendText = "expert" & vbCr & "2" & vbCr & "filedia" & vbCr & "0" & vbCr & "dxfout" & vbCr & DXFpath & vbCr & "v" & vbCr & Ver & vbCr & "o" & vbCr & "L" & vbCr & vbCr & fig
                    send_Com(SendText)
                    SendText = "expert" & vbCr & "0" & vbCr & "filedia" & vbCr & "1"
                    send_Com(SendText)

                Case "before"
                    SendText = "expert" & vbCr & "2" & vbCr & "filedia" & vbCr & "0" & vbCr & "dxfout" & vbCr & DXFpath & vbCr & "v" & vbCr & Ver & vbCr & "o" & vbCr & "P" & vbCr & vbCr & fig
                    send_Com(SendText)
                    SendText = "expert" & vbCr & "0" & vbCr & "filedia" & vbCr & "1"
                    send_Com(SendText)

                Case "False"
                    SendText = "expert" & vbCr & "2" & vbCr & "filedia" & vbCr & "0" & vbCr & "dxfout" & vbCr & DXFpath & vbCr & "v" & vbCr & Ver & vbCr & "o" & vbCr & "All" & vbCr & vbCr & fig
                    send_Com(SendText)
                    SendText = "expert" & vbCr & "0" & vbCr & "filedia" & vbCr & "1"
                    send_Com(SendText)

                Case "NON"
                    ' Same sequence without the "o" step, so fig follows Ver directly.
                    SendText = "expert" & vbCr & "2" & vbCr & "filedia" & vbCr & "0" & vbCr & "dxfout" & vbCr & DXFpath & vbCr & "v" & vbCr & Ver & vbCr & fig 'Option無し
                    send_Com(SendText)
                    SendText = "expert" & vbCr & "0" & vbCr & "filedia" & vbCr & "1"
                    send_Com(SendText)
                Case Else
                    Beep()
                    MsgBox("オプションの選択が適当でありません？ ", vbQuestion + vbSystemModal, "コードの確認")
            End Select
            ' Runs for every Opt, including the unrecognised case.
            send_Esc()
        End If


    End Function

    Public DataList As String

    ''' <summary>
    ''' Returns "" at once when Section, Symbo or Code is empty; otherwise reads the exported DXF
    ''' file as Shift_JIS.
    ''' </summary>
    Public Function DxfExtract2(ByVal Section As String, ByVal TABLE As String, ByVal Symbo As String, ByVal Code As String) As String
        DxfExtract2 = ""
        If Section = "" Then Exit Function
        If Symbo = "" Then Exit Function
        If Code = "" Then Exit Function
        '================================================
        Dim DXFpath As String 'DXFファイルパス
        DXFpath = Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "\MK_Autofile.dxf"

        Dim sr As StreamReader = New StreamReader(DXFpath, Encoding.GetEncoding("shift_jis"))
        '----------------------------------
        '②データの取り込み
        '----------------------------------
        Dim ReadLine As String 'ファイルの一行分

        Dim ReadList As String = String.Empty 'Out put data
        '------------------------------
        Dim no As Single = 0
        Dim SECstart As Single = 0
        Dim TABstart As Single = 0
        Dim CPYstart As Single = 0 'ReadList の先頭行

        ' First pass: copies the block of lines into ReadList, counting file lines in no.
        While sr.Peek() > -1
            no += 1
            ReadLine = sr.ReadLine()
            ' Any line equal to Section or TABLE moves its start mark, whether it is a code or a
            ' value line. Once copying has begun, it goes on to the end mark.
            Select Case ReadLine
                Case Section
                    SECstart = no

                Case TABLE
                    TABstart = no
            End Select


            ' With no TABLE, copying runs from the Section line through ENDSEC; with a TABLE, it
            ' starts at the TABLE line once both marks are seen and runs through ENDTAB.
            If TABLE = "" Then
                If SECstart > 0 Then
                    If no >= SECstart Then
                        ReadList += ReadLine & Environment.NewLine
                    End If
                    If ReadLine = "ENDSEC" Then Exit While
                End If
            Else
                If SECstart > 0 And TABstart > 0 Then
                    If no >= TABstart Then
                        ReadList += ReadLine & Environment.NewLine
                    End If
                    If ReadLine = "ENDTAB" Then Exit While
                End If
            End If
            ' The file line of the first copied line; DataList counts its line numbers from there.
            If CPYstart = 0 And ReadList <> "" Then CPYstart = no

        End While

        sr.Close()

        '==================================
        Dim cdStr() As String = Code.Split("/")
        ' CntStr counts the "/" separators, so "8/62" gives cdStr {"8","62"} and CdLength 1, and
        ' the loop below visits every code.
        Dim CdLength As Integer = CntStr(Code, "/")
        Dim i As Integer

        Dim subData As String = String.Empty
        Dim symFlg As Integer
        Dim dataNo As String
        Dim codeFlg As Integer
        Dim crItem As Integer
        Dim crData As Integer

        Dim logCode As String = ""
        Dim cntCode As Integer = 0
        DataList = ""

        ' Second pass, once per requested group code, over ReadList from its start.
        For i = 0 To CdLength

            Dim sr2 As New StringReader(ReadList)
            no = 0
            symFlg = 0
            codeFlg = 0
            crItem = 0
            Dim copyCode As String = cdStr(i)

            While sr2.Peek() > -1
                no += 1

                ' Parity assumes ReadList starts on a value line: odd lines (crData 1) are values
                ' and even lines (crData 0) are group codes.
                crData = no Mod 2
                dataNo = sr2.ReadLine()

                ' Uses flags from the previous line: if that line was the requested code inside a
                ' Symbo record, this value is kept, and DataList records its file line number as
                ' CPYstart + no - 1.
                If symFlg = 1 And codeFlg = 2 Then
                    logCode += vbCr & dataNo
                    DataList += (CPYstart + no - 1) & "/" & dataNo & vbTab

                End If

                ' codeFlg becomes 2 on entering a record whose value is Symbo and 1 on any group
                ' code 0, which starts the next record.
                If crData = 1 And dataNo = Symbo Then
                    codeFlg = 2
                ElseIf crData = 0 And Trim(dataNo) = "0" Then
                    codeFlg = 1
                Else
                    codeFlg = codeFlg
                End If

                ' Each new Symbo record after the first code-0 line adds a header of tab, code and
                ' "/"; cntCode is shared by all codes, so only the very first header has no
                ' leading CR.
                If symFlg = 0 And codeFlg = 2 And dataNo = Symbo And crItem > 0 Then
                    Select Case cntCode
                        Case 0
                            logCode = vbTab & logCode & copyCode & "/"
                        Case Is > 0
                            logCode = logCode & vbCr & vbTab & copyCode & "/"
                    End Select
                    cntCode += 1
                End If

                If crData = 0 And Trim(dataNo) = copyCode Then
                    symFlg = 1
                Else
                    symFlg = 0
                End If
                '------------------------------
                If crData = 0 And Trim(dataNo) = "0" Then
                    crItem += 1
                End If

            End While
            sr2.Close()

        Next i
        ' Result: one tab-led block per matched record, each header followed by CR-separated
        ' values.
        DxfExtract2 = logCode

    End Function

#End Region

#Region "AutoCAD VariNameの検出"
    ''' <summary>
    ''' Holds the value found by the last GetVariable call.
    ''' </summary>
    Public System_text As String

    ''' <summary>
    ''' Returns "1" when the value came from the prompt, "2" when it came from the history and "0"
    ''' when neither held one; Escape is sent before and after.
    ''' </summary>
    Public Function GetVariable(ByVal Name As String) As String
        send_Esc()
        send_Com(Name)

        GetAuto.GetCommand()

        ' A prompt with a default such as "<5>" gives System_text "5".
        If InStr(GetAuto.CommandText, "<") > 0 And InStr(GetAuto.CommandText, ">") > 0 Then
            System_text = GetAuto.CommandText.Split("<")(1).Split(">")(0)
            GetVariable = "1"
        Else
            GetAuto.GetTextHist()

            Dim r As Single = GetAuto.TextHist.LastIndexOf("=")
            ' count2 is the number of characters after the last "=": for a history ending "X = 5",
            ' "=" is at index 2, so 6 - 3 = 3 and Right gives " 5".
            Dim count2 As Integer = CInt(Len(GetAuto.TextHist) - (r + 1))

            If GetAuto.TextHist.LastIndexOf("=") > 0 Then
                ' Splitting " 5" on spaces gives {"", "5"}, so element 1 is the value; an "=" at
                ' index 0 counts as not found.
                System_text = Strings.Right(GetAuto.TextHist, count2).Split(" ")(1)
                GetVariable = "2"
            Else
                System_text = ""
                GetVariable = "0"
            End If
        End If
        send_Esc()

    End Function

    ''' <summary>
    ''' Counts non-overlapping occurrences of org in S, advancing past each match: "8/62/10" with
    ''' "/" gives 2.
    ''' </summary>
    Function CntStr(ByVal S As String, ByVal org As String) As Long
        Dim Nx, Lo, Ct As Integer
        Lo = Len(org)
        Nx = 1
        Ct = 0
        Do
            Nx = InStr(Nx, S, org)
            If Nx > 0 Then
                Nx = Nx + Lo
                Ct = Ct + 1
            End If
        Loop Until Nx = 0
        CntStr = Ct

    End Function
#End Region

End Module
