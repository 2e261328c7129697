''' <summary>
''' Evaluates typed arithmetic expressions and prepares them for display and storage on Form1. 数式
''' normalizes the text and has 度の取得 and deg replace trig calls with numeric results. It then runs a
''' recursive-descent parser: sub1 handles + and -, sub2 handles * and /, sub3 handles ^, sub4
''' handles a sign, and sub5 with Atom handles brackets, numbers and Func names, all reading tokens
''' from GetToken. The parser shares module-level state (Token, TokenType, the text s, its length
''' SLen, the position GP and the bracket count KAKKO), which 数式 resets before the first GetToken,
''' so one parse must finish before another starts. 作図文字 turns an expression into stacked exponent
''' and subscript display codes, データ入力 fills letter placeholders from text boxes, and 数式保存 and yomi
''' write and read the same key=value .sik lines.
''' </summary>
Module susiki

    'データセット作成
    '       ｔｘｔ１
    '数本体
    '       ＡＢＣＤ
    '       ｙｙｚｚ
    '文字データ

    Private Token As String                              '1 Token (文字と数字)
    Private TokenType As Integer                        '2 TokenType　    1　：　()+-*/　文字          2  :  数字       3 : base
    Private s As String                                  '3 計算する式
    Private SLen As Integer                              '4 文字の全体数
    ''' <summary>
    ''' 1-based position in s of the next character GetToken reads; it runs past SLen once the text
    ''' is used up.
    ''' </summary>
    Private GP As Integer                                '5 GP番号
    Private KAKKO As Integer                             '6 開き括弧と閉じ括弧の数
    ''' <summary>
    ''' Only these seven characters end a token, so "." and letters do not: "3.5" and "2x" each stay
    ''' one token.
    ''' </summary>
    Private Const DELIMITA = "+-*/()^"              '7
    ''' <summary>
    ''' A token is read as a number only when its first character is one of these digits, so ".5"
    ''' starts a name token instead.
    ''' </summary>
    Private Const NUMBER = "0123456789"     '7
    ''' <summary>
    ''' Degrees per radian (180/π): degree values are divided by it before Math.Sin, Math.Cos and
    ''' Math.Tan, and radian results from Math.Atan are multiplied by it.
    ''' </summary>
    Private Const RAD As Double = 57.2957795130823

    ''' <summary>
    ''' Because 式 is passed ByRef, the caller's variable ends up holding the rewritten expression
    ''' text; the Double result comes from the recursive-descent parse that starts at sub1.
    ''' </summary>
    Public Function 数式(ByRef 式) As Double
        式 = StrConv(式, VbStrConv.Narrow) '全角(指数など)を小文字英数に
        式 = StrConv(式, VbStrConv.Lowercase) '大文字を小文字に
        式 = Replace(式, " ", "")     '半角スペースがあれば消去する
        'Ｘの乗数を計算しないサブルーチン
        Dim iii As Integer
        Dim aaa As Integer
        Dim bbb As String
        Dim ccc As String
        Dim ddd As Integer
        Dim 無 As String
        ' Drops each "_" together with the text up to the first ")" after it, or to the end when
        ' there is none, so subscripts are shown but not calculated: "a_(1)+2" becomes "a+2".
        While InStr(式, "_") <> 0
            iii = Len(式)
            aaa = InStr(式, "_")
            bbb = Left(式, aaa - 1)
            ccc = Mid(式, aaa, iii - aaa + 1)
            ddd = Len(ccc)
            Dim eee As Integer
            eee = InStr(ccc, ")")
            If eee = 0 Then eee = ddd
            無 = Mid(ccc, eee + 1, ddd - eee + 1)
            式 = bbb & 無
        End While
        式 = Replace(式, "sin^(-1)", "asin") 'サインシータの置換
        式 = Replace(式, "cos^(-1)", "acos") 'コサインシータの置換
        式 = Replace(式, "tan^(-1)", "atan") 'タンジェントシータの置換
        ' Trig calls are resolved here, before the tokenizer state below is reset, because 度の取得
        ' may call 数式 again for an inverse-trig argument and that nested call resets GP, s, SLen
        ' and KAKKO.
        If InStr(式, "sin") <> 0 Or InStr(式, "cos") <> 0 Or InStr(式, "tan") <> 0 Or InStr(式, "asin") <> 0 Or InStr(式, "acos") <> 0 Or InStr(式, "atan") <> 0 Then
            式 = 度の取得(式)
        End If
        式 = Replace(式, "×", "*") 'かける記号の置換
        式 = Replace(式, "÷", "/") 'わる記号の置換
        式 = Replace(式, "=", "") 'イコールの消去
        式 = Replace(式, "√", "sqrt") 'ルートの置換
        式 = Replace(式, ",", "") '「，」を消去する
        式 = Replace(式, "{", "(") '中括弧を丸括弧に変換
        式 = Replace(式, "}", ")") '中括弧を丸括弧に変換
        式 = Replace(式, "[", "(") '大括弧を丸括弧に変換
        式 = Replace(式, "]", ")") '大括弧を丸括弧に変換
        式 = Replace(式, "π", "3.14159265358979") 'オブジェクトに入力してあるパイを計算用に変換
        式 = Replace(式, "pi()", "3.14159265358979") 'エクセルのパイを計算用に変換
        式 = Replace(式, "rad", "57.2957795130823")

        '開き括弧と閉じ括弧の数を計算する変数に０を代入する
        KAKKO = 0
        'GetTokenのためのGP番号に１を代入する
        GP = 1
        'GetTokenのために式をsに代入する
        s = 式
        'GetTokenのために式の長さをSLenに代入する
        SLen = Len(式)
        'トークンを取り出す
        '被数を生成してsub1へ送る
        Call GetToken()
        ' 被数 is only a seed: sub1 and the functions under it overwrite it through ByRef before
        ' they read it.
        Dim 被数 As Double
        被数 = 0
        Dim 答 As Double
        答 = sub1(被数)
        If KAKKO <> 0 Then
            '括弧にエラー
        End If
        Return 答
    End Function
    ''' <summary>
    ''' Lowest precedence level: a term comes from sub2, then each following + or - is folded in
    ''' left to right, so 8-3-2 gives (8-3)-2 = 3.
    ''' </summary>
    Public Function sub1(ByRef value As Double) As Double
        Dim partial_value As Double
        '仮被数にsub2の結果を代入する
        value = sub2(value)
        ' Any other token, such as ")" or the empty token at the end of s, ends the loop and is
        ' left for the caller.
        While Token = "+" Or Token = "-"
            'オペレータを取り出す
            Dim op As String
            'オリジナルのトークンをオペレータに
            op = Token
            'トークンを取り出す
            Call GetToken()
            partial_value = sub2(partial_value)
            Select Case op
                Case "+"
                    value = value + partial_value
                Case "-"
                    value = value - partial_value
            End Select
        End While
        'sub1の結果としては仮被数を返す
        sub1 = value
    End Function
    ''' <summary>
    ''' Multiplication and division, left to right: 12/3*2 gives (12/3)*2 = 8.
    ''' </summary>
    Public Function sub2(ByRef value As Double) As Double
        Dim partial_value As Double
        '仮被数に編集中の被数を代入し
        value = sub3(value)
        While Token = "*" Or Token = "/"
            Dim op As String
            'オリジナルのトークンをオペレータに代入し
            op = Token
            'トークンを取り出し
            Call GetToken()
            partial_value = sub3(partial_value)
            Select Case op
                Case "*"
                    value = value * partial_value
                Case "/"
                    ' With a zero on either side of "/", control jumps to L11 before sub2 is
                    ' assigned, so sub2 returns 0, the Double default: 5/0 and 0/5 both give 0.
                    If value = 0 Or partial_value = 0 Then
                        GoTo L11
                    Else
                        value = value / partial_value
                    End If
            End Select
        End While
        'sub1の結果としては仮被数を返す
        sub2 = value
L11:
    End Function
    ''' <summary>
    ''' The While loop makes ^ left-associative, so 2^3^2 gives (2^3)^2 = 64, and since each operand
    ''' comes from sub4 a sign binds tighter than ^: -2^2 gives (-2)^2 = 4.
    ''' </summary>
    Public Function sub3(ByRef value As Double) As Double
        '仮被数に編集中の被数を代入し
        value = sub4(value)
        Dim partial_value As Double
        While Token = "^"
            'オペレータを取り出し
            Dim op As String
            'オリジナルトークンをオペレータに代入しA
            op = Token
            'トークンを取り出し
            Call GetToken()
            partial_value = sub4(partial_value)
            If op = "^" Then value = value ^ partial_value
        End While
        'sub1の結果としては仮被数を返す
        sub3 = value
    End Function
    ''' <summary>
    ''' At most one leading sign is taken here. With "--2" the first "-" applies to an operand that
    ''' Atom reads as 0, and sub1 then treats the second as a binary minus, giving 0-(-2) = 2.
    ''' </summary>
    Public Function sub4(ByRef value As Double) As Double
        Dim unary_op As String
        If Token = "+" Or Token = "-" Then
            unary_op = Token
            'トークンを取り出し
            Call GetToken()
        End If
        value = sub5(value)
        If unary_op = "-" Then value = -value
        'sub1の結果としては仮被数を返す
        sub4 = value
    End Function
    ''' <summary>
    ''' After "(" the inner expression is parsed from sub1 again, so brackets restart precedence:
    ''' 2*(3+4) gives 14.
    ''' </summary>
    Public Function sub5(ByRef value As Double) As Double
        If Token = "(" Then
            'トークンを取り出し
            Call GetToken()
            ' The current token after the inner sub1 should be the matching ")", and the GetToken
            ' below steps over it.
            value = sub1(value)
            'トークンを取り出し
            Call GetToken()
        Else
            value = Atom()
        End If
        sub5 = value
    End Function
    ''' <summary>
    ''' A type 3 token is a name handed to Func, which advances past it itself; a type 2 token is a
    ''' number. A delimiter or the empty end token gives 0 and is not consumed, so a trailing "2*"
    ''' evaluates as 2*0 = 0.
    ''' </summary>
    Public Function Atom() As Double
        Dim a As Double
        If TokenType = 3 Then
            a = Func(Token)
        ElseIf TokenType = 2 Then
            ' Val reads the leading numeric part, so a token such as "2x" gives 2.
            a = Val(Token)
            'トークンを取り出し
            Call GetToken()
        End If
        Atom = a
    End Function
    ''' <summary>
    ''' Replaces each sin, cos, tan, asin, acos or atan call, left to right, with its result as
    ''' text, so the parser, which has no trig functions, sees plain numbers. Each pass handles the
    ''' first call in 次, appends the text before it and the result to s1, and continues with the
    ''' text after its ")". With Option1 checked, "sin(30°)+1" becomes "0.5+1".
    ''' </summary>
    Public Function 度の取得(ByRef 式)
        Dim n As Integer
        Dim 次 As String
        Dim 初 As Integer
        Dim 終 As Integer
        Dim ｻｲｽ As String
        Dim まとめ As String
        Dim s1 As String
        Dim ｻｲｽ開始1 As String
        Dim ｻｲｽ終了1 As String
        次 = 式
        'sinＸ/coｓＸ/tanＸを求める
        'Ｘの値は度数法（ｄｅｇ）である
        Dim a(99)
        Dim ｻｲｽ開始 As String
        Dim b(99)
        Do
            ｻｲｽ開始 = 次
            Dim ｻｲｽ無 As String
            n = 0
            'sin初括弧を探す
            Dim i As Integer
            ' a(0) ends up as the position where the first call starts; "asin" also matches "sin"
            ' one place later, but that entry comes after it.
            For i = 1 To Len(ｻｲｽ開始)
                '括弧の数を一つインクリメントする
                If Mid(次, i, 3) = "sin" Or _
                    Mid(次, i, 3) = "cos" Or _
                    Mid(次, i, 3) = "tan" Or _
                    Mid(次, i, 4) = "asin" Or _
                    Mid(次, i, 4) = "acos" Or _
                    Mid(次, i, 4) = "atan" Then
                    a(n) = i
                    n = n + 1
                Else
                    a(n) = 0
                End If
            Next
            ' ｻｲｽ無 is the text from that call to the end; b(0) is the position of its first ")"
            ' counted within ｻｲｽ無.
            If a(0) <> 0 Then
                '初括弧が見つかったら
                初 = 0
                'sin初括弧の最後を探す
                終 = Len(ｻｲｽ開始)
                ｻｲｽ無 = Mid(次, a(0), 終)
                For i = 1 To Len(ｻｲｽ開始)
                    If Mid(ｻｲｽ無, i, 1) = ")" Then
                        b(初) = i
                        初 = 初 + 1
                    Else
                        b(初) = 0
                    End If
                Next
            End If
            ' An empty "()" at the end, other than pi(), stops the conversion with a message, and
            ' the function returns without a value.
            If Right(ｻｲｽ開始, 2) = "()" And Right(ｻｲｽ開始, 4) <> "pi()" Then
                MsgBox("求める角度の値を、-1 ～ 1 の範囲で指定して下さい。")
                Exit Function
            End If
            ' Without a call or without a ")" after it, control goes to Exit Do, and s1 followed
            ' by the remainder from the last pass is returned.
            If a(0) <> 0 And b(0) <> 0 Then
                'sin初括弧が見つかって、対応する終括弧が見つかったとき
                If Left(ｻｲｽ無, 1) = "a" And (Right(ｻｲｽ開始, 2) <> "()" Or Right(ｻｲｽ開始, 4) = "pi()") Then
                    'Ｘの値（数式のときは計算した値）から「度」を取得する
                    'サイス開始から括弧手前までをサイス開始1に代入する
                    ｻｲｽ開始1 = Left(ｻｲｽ開始, a(0) - 1)
                    Dim q1 As Integer
                    Dim q2 As Integer
                    ' The argument is the text between the first "(" and the first ")", so it
                    ' cannot itself contain brackets.
                    q1 = InStr(ｻｲｽ無, "(")
                    q2 = InStr(ｻｲｽ無, ")")
                    まとめ = Mid(ｻｲｽ無, q1 + 1, q2 - q1 - 1)
                    ｻｲｽ終了1 = Mid(ｻｲｽ無, b(0) + 1, 終 - b(0))
                    ｻｲｽ = Left(ｻｲｽ無, 5)
                    Dim Ｘ As Double
                    ' An argument that is not a plain number is calculated first. asin uses
                    ' atan(x/√(1-x²)); ±1 are set directly because the square root would be 0.
                    ' Example: x=0.5 gives atan(0.5/0.866)·RAD = 30. acos is 90 minus that angle,
                    ' so acos(0.5) gives 60.
                    If Not IsNumeric(まとめ) Then まとめ = 数式(まとめ)
                    If IsNumeric(まとめ) Then
                        Ｘ = CDbl(まとめ)
                        If Left(ｻｲｽ, 4) = "asin" Then
                            If Ｘ < -1 Or Ｘ > 1 Then
                                MsgBox("求める角度のサインの値を、-1 ～ 1 の範囲で指定して下さい。")
                                Exit Function
                            ElseIf Ｘ = 1 Then
                                まとめ = 90
                            ElseIf Ｘ = -1 Then
                                まとめ = -90
                            Else
                                まとめ = Math.Atan(Ｘ / Math.Sqrt(-1 * Ｘ * Ｘ + 1)) * RAD
                            End If
                        ElseIf Left(ｻｲｽ, 4) = "acos" Then
                            If Ｘ < -1 Or Ｘ > 1 Then
                                MsgBox("求める角度のコサインの値を、-1 ～ 1 の範囲で指定して下さい。")
                                Exit Function
                            ElseIf Ｘ = 1 Then
                                まとめ = 0
                            ElseIf Ｘ = -1 Then
                                まとめ = 180
                            Else
                                まとめ = (-Math.Atan(Ｘ / Math.Sqrt(-1 * Ｘ * Ｘ + 1)) + Math.PI / 2) * RAD
                            End If
                        ElseIf Left(ｻｲｽ, 4) = "atan" Then
                            まとめ = Math.Atan(Ｘ) * RAD
                        End If
                    End If
                Else
                    'サイス開始から括弧手前までをサイス開始1に代入する
                    ｻｲｽ開始1 = Left(ｻｲｽ開始, a(0) - 1)
                    '括弧の中の文字をサイスまとめに代入する
                    まとめ = Mid(ｻｲｽ無, 5, b(0) - 5)
                    'サイス終了をサイス終了1に代入する
                    ｻｲｽ終了1 = Mid(ｻｲｽ無, b(0) + 1, 終 - Len(まとめ))
                    ｻｲｽ = Left(ｻｲｽ無, 4)

                    ' For sin, cos and tan the argument starts at the fifth character, just after
                    ' a four-character head like "sin(", and runs to the first ")". It is not
                    ' calculated but read by deg, so it takes forms like 30° or 30°15'20". In
                    ' "sin(30°)+1", b(0) is 8, the argument is "30°" and ｻｲｽ終了1 is "+1".
                    Dim Ｘ As Double
                    Ｘ = deg(まとめ)
                    ' The result is written without an exponent, which the tokenizer would split at
                    ' its sign: cos(90°) gives "0", not "6.12323399573677E-17".
                    If Left(ｻｲｽ, 3) = "sin" Then
                        まとめ = Format(Math.Sin(Ｘ / RAD), "0.###############")
                    ElseIf Left(ｻｲｽ, 3) = "cos" Then
                        まとめ = Format(Math.Cos(Ｘ / RAD), "0.###############")
                    ElseIf Left(ｻｲｽ, 3) = "tan" Then
                        まとめ = Format(Math.Tan(Ｘ / RAD), "0.###############")
                    End If
                End If
            Else
                Exit Do
            End If
            ' s1 collects, across passes, the converted prefix: the text before each call followed
            ' by its result.
            s1 = s1 & ｻｲｽ開始1 & まとめ
            '次が空白だったら
            If InStr(ｻｲｽ終了1, "si") = 0 And _
                InStr(ｻｲｽ終了1, "co") = 0 And InStr(ｻｲｽ終了1, "ta") = 0 Then
                次 = s1 & ｻｲｽ終了1
                度の取得 = 次
                ' Reached when the remainder holds none of "si", "co" or "ta"; every supported
                ' name contains one of these pairs, so no call is left to convert.
                Exit Function
            Else
                次 = ｻｲｽ終了1
            End If
        Loop
        次 = s1 & ｻｲｽ終了1
        度の取得 = 次
    End Function
    ''' <summary>
    ''' Turns angle text into decimal degrees. Only the text before "°" is read as degrees, so an
    ''' argument without "°" gives 0. With Option2 checked, the minutes between "°" and "'" and the
    ''' seconds before the double quote are added: 30°15'36" gives 30 + 15/60 + 36/3600 = 30.26.
    ''' </summary>
    Public Function deg(ByRef mydata)
        Dim ix As Integer
        Dim ix2 As Integer '" を探す
        Dim ix1 As Integer '° を探す
        Dim dd As String
        Dim mm As String
        Dim myminus As Integer
        Dim ss As String
        'mydataの文字列がnullだったら''nullを返す
        If mydata = "" Then
            deg = ""
            Exit Function
        End If
        myminus = 0
        ' The sign is removed here and reapplied at the end so the parsing below sees unsigned
        ' text; since mydata is ByRef, the caller's variable also loses the "-".
        If Left(mydata, 1) = "-" Then
            myminus = -1
            mydata = Mid(mydata, 2)
        End If
        'mydataを文字列変数に代入する
        Dim moji As String
        moji = mydata
        '°を探す
        ix1 = InStr(moji, "°")
        '°が見つかったら
        If ix1 <> 0 Then
            '°の左側の数字を整数部に代入し
            dd = Left(moji, ix1 - 1)
        End If
        '°の右側の数字を分(math)に代入する
        ix2 = InStr(moji, "'")
        If ix2 <> 0 Then
            mm = Mid(moji, ix1 + 1, ix2 - ix1 - 1)
        End If
        ' The search runs on the text after the "'" (or on all of it when there is none), so ix
        ' counts from there and ss is the text between "'" and the double quote.
        ix = InStr(Mid(moji, ix2 + 1, Len(moji) - ix2), """")
        If ix <> 0 Then
            ss = Mid(moji, ix2 + 1, ix - 1)
        End If
        If Form1.Option1.Checked = True Then
            deg = Val(dd)
        ElseIf Form1.Option2.Checked = True Then
            deg = Val(dd) + Val(mm) / 60 + Val(ss) / 3600
        End If
        ' Exactly 360 is kept; only larger values are reduced.
        If deg > 360 Then
            deg = ma360(deg)
        End If
        If myminus = -1 Then
            deg = -deg
        End If
    End Function
    ''' <summary>
    ''' Reads one operand with sub4 after stepping past the name, so the argument is a number, a
    ''' signed number or a bracketed expression. sqrt(9)+1 gives 4, and sqrt(4)^2 gives 4 because
    ''' sub3 applies ^ to the function's result. Int rounds down, so int(-2.5) gives -3. An unknown
    ''' name returns 0 without being consumed, and a runtime error shows a message and returns 0.
    ''' </summary>
    Public Function Func(ByRef 関数名 As String) As Double
        On Error GoTo L4
        Dim 被数 As Double
        Select Case 関数名
            Case "abs"
                GetToken()
                被数 = sub4(被数)
                Func = Math.Abs(被数)
                Exit Function
            Case "int"
                GetToken()
                被数 = sub4(被数)
                Func = Int(被数)
                Exit Function
            Case "exp"
                GetToken()
                被数 = sub4(被数)
                Func = Math.Exp(被数)
                Exit Function
            Case "log"
                GetToken()
                被数 = sub4(被数)
                Func = Math.Log(被数)
                Exit Function
            Case "sqrt"
                GetToken()
                被数 = sub4(被数)
                Func = Math.Sqrt(被数)
                Exit Function
        End Select
        Exit Function
L4:     MsgBox("計算できません")
    End Function
    ''' <summary>
    ''' Reduces an angle above 360 by whole turns: 725 gives 725 - 2*360 = 5 and 720 gives 0.
    ''' Negative input is reduced on its absolute value and negated back, so -725 gives -5. An empty
    ''' value returns "".
    ''' </summary>
    Public Function ma360(ByRef mydata)

        Dim myminus As Integer
        'mydataの文字列がnullだったら''nullを返す
        If CStr(mydata) = "" Then
            ma360 = ""
            Exit Function
        End If
        myminus = 0
        If mydata < 0 Then
            myminus = -1
            mydata = -mydata
        End If
        If mydata > 360 Then
            mydata = mydata - Int(mydata / 360) * 360
        End If
        If myminus = -1 Then
            mydata = -mydata
        End If
        ma360 = mydata
    End Function
    ''' <summary>
    ''' Reads the token at GP into Token and TokenType and moves GP past it. A delimiter is one
    ''' character; a token starting with a digit is a number (type 2) and any other is a name (type
    ''' 3), both running to the next delimiter. At the end of s Token becomes "" while TokenType
    ''' keeps its last value.
    ''' </summary>
    Function GetToken()
        Dim i As Integer
        If GP > SLen Then
            '式の最後は、StoryOrExpとする。
            Token = ""
            Exit Function
        End If
        'デリミターを取り出す
        If InStr(DELIMITA, Mid(s, GP, 1)) <> 0 Then
            Token = Mid(s, GP, 1)                               'デリミターをTokenに代入
            TokenType = 1                                           'TokenType=1 デリミター
            GP = GP + 1                                    'GP番号を次へ進める
            If Token = "(" Then
                'デリミターが開き括弧の時には、括弧の数をインクリメントする
                KAKKO = KAKKO + 1
            ElseIf Token = ")" Then
                'デリミターが閉じ括弧の時には、括弧カウンタをデクリメントする
                KAKKO = KAKKO - 1
            End If
            Exit Function
        End If
        '数値を取り出す
        If InStr(NUMBER, Mid(s, GP, 1)) <> 0 Then
            ' When no delimiter follows, the loop leaves i at SLen + 1, so the token runs to the
            ' end of s.
            For i = GP To SLen
                If InStr(DELIMITA, Mid(s, i, 1)) <> 0 Then Exit For
            Next
            Token = Mid(s, GP, i - GP)
            TokenType = 2
            GP = i
            Exit Function
        End If
        'デリミター以外（文字）の取り出し
        For i = GP To SLen
            If InStr(DELIMITA, Mid(s, i, 1)) <> 0 Then Exit For
        Next
        Token = Mid(s, GP, i - GP)
        TokenType = 3
        GP = i
    End Function

    ''' <summary>
    ''' Builds CAD display text: "^(…)" becomes a stacked 0.7-height exponent and "_(…)" a stacked
    ''' subscript, each running to the first ")" after it, or to the end. Example: "x^(2)+1" gives
    ''' "x\A1;{\H0.7x;\S2^;}＋1".
    ''' </summary>
    Function 作図文字(ByRef 文字)
        ' This local s hides the module-level s, so building display text leaves the tokenizer
        ' state untouched.
        Dim s As String
        Dim Len1 As Integer
        Dim Len2 As Integer
        s = Replace(文字, "sqrt", "√")
        s = Replace(s, "pi()", "π")
        s = Replace(s, "{", "｛")
        s = Replace(s, "}", "｝")
        s = Replace(s, "[", "［")
        s = Replace(s, "]", "］")
        ' The Mid statement overwrites the first "*" in place without changing the length; each
        ' pass removes one, so the loop ends when none remain.
        While InStr(s, "*") <> 0
            Len2 = InStr(s, "*")
            Mid(s, Len2, 1) = "×"
        End While
        While InStr(s, "+") <> 0
            Len2 = InStr(s, "+")
            Mid(s, Len2, 1) = "＋"
        End While

        '累乗
        Dim s1 As String
        s1 = s
        Dim 初 As Integer
        Dim 終 As Integer
        Dim 無 As String
        Dim 真 As String
        Dim 基 As String
        Dim 指 As String
        Dim 宇 As String
        Dim 乗 As Double
        Dim 導 As String
        Dim s2
        Dim aaa(99)
        Dim bbb(99)
        ' Each pass rewrites the first "^(" into text holding no "^(", so the loop ends once every
        ' exponent is converted.
        While InStr(s1, "^(") <> 0
            Dim 有 As String = s1
            初 = 0
            For Len2 = 1 To Len(有)
                If Mid(有, Len2, 2) = "^(" Then
                    aaa(初) = Len2
                    初 = 初 + 1
                Else
                    aaa(初) = 0
                End If
            Next
            Len1 = 0
            終 = Len(有)
            無 = Mid(s1, aaa(0), 終)
            For Len2 = 1 To Len(有)
                If Mid(無, Len2, 1) = ")" Then
                    bbb(Len1) = Len2
                    Len1 = Len1 + 1
                Else
                    bbb(Len1) = 0
                End If
            Next
            ' With no ")" after "^(", bbb(0) is set just past the end, so the exponent runs to the
            ' end and 真 is empty.
            If bbb(0) = 0 Then bbb(0) = Len(無) + 1
            If aaa(0) <> 0 And bbb(0) <> 0 Then
                '100用
                基 = Left(有, aaa(0) - 1)
                指 = Mid(無, 3, bbb(0) - 3)
                真 = Mid(無, bbb(0) + 1, 終 - Len(指))


                宇 = "\A1;{\H"
                乗 = 0.7
                導 = "x;\S"
                ' A "/" in the exponent becomes "#" and the closing is ";}" without "^", so
                ' "x^(1/2)" yields "x\A1;{\H0.7x;\S1#2;}".
                If InStr(指, "/") <> 0 Then
                    指 = Replace(指, "/", "#")
                    s2 = ";}"
                Else
                    s2 = "^;}"
                End If
                s1 = 基 & 宇 & 乗 & 導 & 指 & s2 & 真
            End If
        End While

        '最初の_の処理を記入する
        Dim s4 As String
        s4 = s1
        Dim nn1 As String
        Dim mm1 As String
        Dim kk1 As String
        Dim dd1 As String
        Dim ll1 As String
        Dim sa1(99)
        Dim sb1(99)
        While InStr(s4, "_(") <> 0
            Dim 異 As String = s4
            Dim ss As String
            初 = 0
            For Len2 = 1 To Len(異)
                If Mid(異, Len2, 2) = "_(" Then
                    sa1(初) = Len2
                    初 = 初 + 1
                Else
                    sa1(初) = 0
                End If
            Next
            Len1 = 0
            終 = Len(異)
            mm1 = Mid(s4, sa1(0), 終)
            For Len2 = 1 To Len(異)
                If Mid(mm1, Len2, 1) = ")" Then
                    sb1(Len1) = Len2
                    Len1 = Len1 + 1
                Else
                    sb1(Len1) = 0
                End If
            Next
            ' With no ")" after "_(", sb1(0) is set just past the end, so the subscript runs to
            ' the end and kk1 is empty.
            If sb1(0) = 0 Then sb1(0) = Len(mm1) + 1
            If sa1(0) <> 0 And sb1(0) <> 0 Then
                '100用
                ll1 = Left(異, sa1(0) - 1)
                dd1 = Mid(mm1, 3, sb1(0) - 3)
                kk1 = Mid(mm1, sb1(0) + 1, 終 - Len(dd1))
                ss = "\A1;{\H"
                乗 = 0.7
                nn1 = "x;\S^"
                導 = ";}"
                ' The subscript is written after "^" inside the \S code, where the exponent pass
                ' writes it before: "a_(1)" becomes "a\A1;{\H0.7x;\S^1;}".
                s4 = ll1 & ss & 乗 & nn1 & dd1 & 導 & kk1
            End If
        End While
        作図文字 = s4
    End Function

    ''' <summary>
    ''' Substitutes the placeholders Ａ to Ｊ in the expression of Text13 with the values of _Text14_0
    ''' to _Text14_9 and shows the result in Text1. Replacements run in order, so a value that
    ''' itself contains a later letter such as Ｃ is substituted again.
    ''' </summary>
    Public Sub データ入力()
        Dim n9 As Object
        Dim n8
        Dim n7 As Object
        Dim n6 As Object
        Dim n5
        Dim n4 As Object
        Dim n3 As Object
        Dim n2 As Object
        Dim n1 As Object
        Dim n0 As Object
        n0 = Form1._Text14_0.Text
        n1 = Form1._Text14_1.Text
        n2 = Form1._Text14_2.Text
        n3 = Form1._Text14_3.Text
        n4 = Form1._Text14_4.Text
        n5 = Form1._Text14_5.Text
        n6 = Form1._Text14_6.Text
        n7 = Form1._Text14_7.Text
        n8 = Form1._Text14_8.Text
        n9 = Form1._Text14_9.Text
        Dim s As String
        s = Replace(Form1.Text13.Text, "Ａ", n0)
        s = Replace(s, "Ｂ", n1)
        s = Replace(s, "Ｃ", n2)
        s = Replace(s, "Ｄ", n3)
        s = Replace(s, "Ｅ", n4)
        s = Replace(s, "Ｆ", n5)
        s = Replace(s, "Ｇ", n6)
        s = Replace(s, "Ｈ", n7)
        s = Replace(s, "Ｉ", n8)
        s = Replace(s, "Ｊ", n9)
        Form1.Text1.Text = s
    End Sub

    ''' <summary>
    ''' Writes a .sik file of key=value lines: "数式=" with the expression, then "Ａ=" to "Ｊ=" with the
    ''' values of _Text23_0 to _Text23_9; yomi reads these prefixes back.
    ''' </summary>
    Public Sub 数式保存()
        On Error GoTo ERR_SYUDOU

        Dim myFileName As String
        With Form1.CommonDialog1Save
            .Title = "保存"
            .Filter = "数式データ (*.sik)|*.sik"
            .FileName = "新しいファイル.sik"
            .DefaultExt = ".sik"
            ' Cancelling the dialog ends the save before any file is opened.
            If .ShowDialog() <> DialogResult.OK Then
                Exit Sub
            Else
                myFileName = Form1.CommonDialog1Save.FileName
            End If
        End With
        Const e = "False"
        If myFileName = e Then Exit Sub
        ' From here any error jumps to the close below, which the normal path also passes through,
        ' so file 1 is closed on both paths; after an error the message below is shown.
        On Error GoTo ERR_TEZUCHI
        ' File number 1 is fixed, so no other file may be open under that number while saving.
        FileOpen(1, myFileName, OpenMode.Output)
        PrintLine(1, "数式=" & Form1.Text13.Text)
        PrintLine(1, "Ａ=" & Form1._Text23_0.Text)
        PrintLine(1, "Ｂ=" & Form1._Text23_1.Text)  '新しいデータを格納する
        PrintLine(1, "Ｃ=" & Form1._Text23_2.Text)  '新しいデータを格納する
        PrintLine(1, "Ｄ=" & Form1._Text23_3.Text)  '新しいデータを格納する
        PrintLine(1, "Ｅ=" & Form1._Text23_4.Text)  '新しいデータを格納する
        PrintLine(1, "Ｆ=" & Form1._Text23_5.Text)  '新しいデータを格納する
        PrintLine(1, "Ｇ=" & Form1._Text23_6.Text)  '新しいデータを格納する
        PrintLine(1, "Ｈ=" & Form1._Text23_7.Text)  '新しいデータを格納する
        PrintLine(1, "Ｉ=" & Form1._Text23_8.Text)  '新しいデータを格納する
        PrintLine(1, "Ｊ=" & Form1._Text23_9.Text)  '新しいデータを格納する
ERR_TEZUCHI:
        FileClose(1)
        myFileName = ""
        If Err.Number <> 0 Then GoTo ERR_SYUDOU
        Exit Sub
ERR_SYUDOU:
        MessageBox.Show("予期せぬエラーが発生しました、データ保存を中断します。" + Chr(13) + _
        "ご迷惑をおかけして申し訳ございません。", _
        "エラーが発生しました", MessageBoxButtons.OK, MessageBoxIcon.Question)
    End Sub

    ''' <summary>
    ''' Reads a .sik file line by line through the late-bound Scripting.FileSystemObject and puts
    ''' each recognized value back into the box it was saved from.
    ''' </summary>
    Public Sub yomi()
        Dim nn As String
        Dim fso As Object
        Dim ts As Object

        On Error GoTo ERR_SYUDOU
        With Form1.CommonDialog1Open
            .CheckFileExists = True     'ファイルの存在チェック
            .CheckPathExists = True     'パスの存在チェック
            .ShowReadOnly = False       '読み取り専用を非表示
            .Filter = "数式データ(*.sik)|*.sik" '読込みファイルフィルタ
            .InitialDirectory = My.Application.Info.DirectoryPath
            .FileName = ".sik"
            If .ShowDialog() <> DialogResult.OK Then    'ファイルの存在チェック
                Exit Sub
            End If
        End With
        Dim myFileName As String
        myFileName = Form1.CommonDialog1Open.FileName
        ' The label shows the chosen file name without its extension before the file is read.
        Form1.Label9.Text = IO.Path.GetFileNameWithoutExtension(myFileName)
        If myFileName <> "" Then
            fso = CreateObject("Scripting.FileSystemObject")
            '対象のファイルが存在する場合のみ処理
            If fso.FileExists(myFileName) Then
                ts = fso.openTextFile(myFileName)
                Do While ts.AtEndOfStream <> True
                    nn = ts.readLine
                    ' The keys are fixed-length prefixes: "数式=" is three characters, so its value
                    ' starts at the fourth, and "Ａ=" to "Ｊ=" are two, so theirs start at the
                    ' third. Lines with any other prefix are skipped, and a key absent from the
                    ' file leaves its box unchanged.
                    If (Left(nn, 3)) = "数式=" Then
                        Form1.Text13.Text = Mid(nn, 4, Len(nn))
                    ElseIf Left(nn, 2) = "Ａ=" Then
                        Form1._Text23_0.Text = Mid(nn, 3, Len(nn))  '新しいデータを格納する
                    ElseIf Left(nn, 2) = "Ｂ=" Then
                        Form1._Text23_1.Text = Mid(nn, 3, Len(nn))  '新しいデータを格納する
                    ElseIf Left(nn, 2) = "Ｃ=" Then
                        Form1._Text23_2.Text = Mid(nn, 3, Len(nn))  '新しいデータを格納する
                    ElseIf Left(nn, 2) = "Ｄ=" Then
                        Form1._Text23_3.Text = Mid(nn, 3, Len(nn))  '新しいデータを格納する
                    ElseIf Left(nn, 2) = "Ｅ=" Then
                        Form1._Text23_4.Text = Mid(nn, 3, Len(nn))  '新しいデータを格納する
                    ElseIf Left(nn, 2) = "Ｆ=" Then
                        Form1._Text23_5.Text = Mid(nn, 3, Len(nn))  '新しいデータを格納する
                    ElseIf Left(nn, 2) = "Ｇ=" Then
                        Form1._Text23_6.Text = Mid(nn, 3, Len(nn))  '新しいデータを格納する
                    ElseIf Left(nn, 2) = "Ｈ=" Then
                        Form1._Text23_7.Text = Mid(nn, 3, Len(nn))  '新しいデータを格納する
                    ElseIf Left(nn, 2) = "Ｉ=" Then
                        Form1._Text23_8.Text = Mid(nn, 3, Len(nn))  '新しいデータを格納する
                    ElseIf Left(nn, 2) = "Ｊ=" Then
                        Form1._Text23_9.Text = Mid(nn, 3, Len(nn))  '新しいデータを格納する
                    End If
                Loop
                ts.Close()
                fso = Nothing
                ts = Nothing
            End If
        End If
        myFileName = ""
        Exit Sub
ERR_SYUDOU:
        Beep()
        MessageBox.Show("予期せぬエラーが発生しました、データ読込みを中断します。" + Chr(13) + _
        "ご迷惑をおかけして申し訳ございません。", _
        "エラーが発生しました", MessageBoxButtons.OK, MessageBoxIcon.Question)
    End Sub
End Module
