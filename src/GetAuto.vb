Imports System.Text

''' <summary>
''' AutoCAD のコマンドラインとテキスト ウィンドウの文字を Win32 API で読み取る。
''' CommandText はコマンドラインの今の行、TextHist はテキスト ウィンドウの履歴全体。
''' </summary>
Module GetAuto

    ''' <summary>
    ''' WM_GETTEXTLENGTH gives the text length in characters, without the ending null. WindowText
    ''' sizes its buffer from it before sending WM_GETTEXT.
    ''' </summary>
    Public Const WM_GETTEXT As Integer = &HD
    Public Const WM_GETTEXTLENGTH As Integer = &HE

    ''' <summary>
    ''' hWndParent が 0 のときはトップレベル ウィンドウを、それ以外は子ウィンドウを順にたどる。
    ''' </summary>
    Declare Unicode Function FindWindowEx Lib "user32" Alias "FindWindowExW" _
    (ByVal hWndParent As Integer, ByVal hWndChildAfter As Integer, _
     ByVal lpszClass As String, ByVal lpszWindow As String) As Integer

    Declare Unicode Function GetWindowText Lib "user32" Alias "GetWindowTextW" _
    (ByVal hWnd As Integer, ByVal lpString As StringBuilder, ByVal nMaxCount As Integer) As Integer

    Declare Unicode Function GetClassName Lib "user32" Alias "GetClassNameW" _
    (ByVal hWnd As Integer, ByVal lpClassName As StringBuilder, ByVal nMaxCount As Integer) As Integer

    ''' <summary>
    ''' 別プロセスのエディット コントロールの中身は WM_GETTEXT で読む。
    ''' </summary>
    Declare Unicode Function SendMessageText Lib "user32" Alias "SendMessageW" _
    (ByVal hWnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As StringBuilder) As Integer

    'テキスト ウィンドウのキャプション（後ろに図面名が続く）
    Public Const TextCaption As String = "AutoCAD テキスト ウィンドウ - "       'Ver16 以降
    Public Const TextCaptionOL As String = "AutoCAD テキスト画面 - "            'Ver16 より前
    Public Const TextLTCaption As String = "AutoCAD LT テキスト ウィンドウ - "
    Public Const TextLTCaptionOL As String = "AutoCAD LT テキスト画面 - "

    ''' <summary>
    ''' com_Acad が起動中の AutoCAD に合わせて設定する。AutoCAD が無いときは空のまま。
    ''' </summary>
    Public TextWindname As String = ""
    ''' <summary>
    ''' GetTextHist compares this many leading caption characters against TextWindname. A value of 0
    ''' makes it return at once with an empty history.
    ''' </summary>
    Public TextWindLen As Integer = 0

    Public CommandText As String = ""
    Public TextHist As String = ""

    '----------------------------------------
    'コマンドラインの今の行を CommandText に取り込む
    '----------------------------------------
    Public Sub GetCommand()
        ' Cleared first, so each early exit leaves an empty line rather than the one read last
        ' time.
        CommandText = ""
        If Acad.passHwnd = 0 Then Exit Sub

        Dim hEdit As Integer = FindEdit(Acad.passHwnd)
        If hEdit = 0 Then Exit Sub

        ' 入力中の行は最後の行なので、改行で分けて最後を取る
        Dim lines() As String = Replace(WindowText(hEdit), vbCrLf, vbLf).Split(CChar(vbLf))
        ' Split always gives at least one element, so this index exists even for empty text.
        ' "Command:\r\nLINE" becomes "Command:" and "LINE", giving "LINE"; text that ends in a
        ' line break gives "".
        CommandText = lines(lines.Length - 1)
    End Sub

    '----------------------------------------
    'テキスト ウィンドウの履歴を TextHist に取り込む
    '----------------------------------------
    Public Sub GetTextHist()
        TextHist = ""
        If TextWindLen = 0 Then Exit Sub

        ' Parent 0 with child-after 0 returns the first top-level window. Each later call passes
        ' the last handle to get the next, and 0 ends the scan.
        Dim hWnd As Integer = FindWindowEx(0, 0, Nothing, Nothing)
        Do While hWnd <> 0
            Dim caption As String = WindowCaption(hWnd)
            ' Left takes at most TextWindLen characters. When TextWindname is TextCaption, a
            ' caption of "AutoCAD テキスト ウィンドウ - A.dwg" matches, and Mid below leaves "A.dwg".
            If Left(caption, TextWindLen) = TextWindname Then
                ' When no edit child is found, FindEdit gives 0 and WindowText returns "". The
                ' history then stays empty, but the scan still stops at this window.
                TextHist = WindowText(FindEdit(hWnd))
                ' タイトルに図面名が無かったときは、キャプションの残りを図面名とする
                If Acad.dwgName = "" Then
                    Acad.dwgName = Trim(Mid(caption, TextWindLen + 1))
                End If
                Exit Do
            End If
            hWnd = FindWindowEx(0, hWnd, Nothing, Nothing)
        Loop
    End Sub

    ''' <summary>
    ''' 子ウィンドウを深さ優先でたどり、クラス名に "Edit" を含む最初のものを返す（無ければ 0）。
    ''' </summary>
    Private Function FindEdit(ByVal hParent As Integer) As Integer
        Dim hChild As Integer = FindWindowEx(hParent, 0, Nothing, Nothing)
        Do While hChild <> 0
            Dim cls As New StringBuilder(256)
            GetClassName(hChild, cls, cls.Capacity)
            ' CompareMethod.Text makes the match case-insensitive, so class names such as "EDIT"
            ' or "RichEdit20W" also count. Each child is tested before its own children, and those
            ' before its later siblings.
            If InStr(cls.ToString(), "Edit", CompareMethod.Text) > 0 Then Return hChild

            Dim found As Integer = FindEdit(hChild)
            If found <> 0 Then Return found
            hChild = FindWindowEx(hParent, hChild, Nothing, Nothing)
        Loop
        Return 0
    End Function

    Private Function WindowCaption(ByVal hWnd As Integer) As String
        Dim sb As New StringBuilder(256)
        GetWindowText(hWnd, sb, sb.Capacity)
        Return sb.ToString()
    End Function

    Private Function WindowText(ByVal hWnd As Integer) As String
        If hWnd = 0 Then Return ""
        Dim n As Integer = SendMessageText(hWnd, WM_GETTEXTLENGTH, 0, Nothing)
        ' WM_GETTEXT takes the buffer size including the ending null, so n + 1 fits all n
        ' characters; text of 5 characters gets a 6-character buffer.
        Dim sb As New StringBuilder(n + 1)
        SendMessageText(hWnd, WM_GETTEXT, n + 1, sb)
        Return sb.ToString()
    End Function

End Module
