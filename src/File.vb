' Keeps the registration state and the trial start date under the current user's registry key
' Software\nan\sogo. regGetM sets the shared flag regTyp to 1 when the stored registration value
' matches keyatai, and regSetM writes that value. pass_Siyo checks the flag first. If the flag is
' not set, it either records today's date as the trial start through regSetDay or reads it back
' through regGetDay, and then either reports the days left or locks Form1's input controls. The
' date is stored encrypted: EncryptString and DecryptString derive the same AES key and IV from a
' password through GenerateKeyFromPassword.
Imports Microsoft.Win32.Registry
Module File

    'グローバル変数
    Public regTyp As Integer

    ''' <summary>
    ''' Set to 1 by regGetDay when an encrypted start date exists; only pass_Siyo reads it.
    ''' </summary>
    Private regDayTyp As Integer
    ''' <summary>
    ''' The decrypted start date as text, filled by regGetDay and parsed by pass_Siyo.
    ''' </summary>
    Public regDayname As String

    'グローバル定数
    Public keyname As String = "LU1"
    ''' <summary>
    ''' regSetM writes this value and regGetM accepts only an exact match, so the two stay in step.
    ''' </summary>
    Public keyatai As String = "zrkbrh6di7u" '注意！ 変えると登録ユーザー全員が正規登録無効になるので要注意.
    ''' <summary>
    ''' The registry value name under which regSetDay stores the encrypted trial start date.
    ''' </summary>
    Public keyday As String = "sqauhy"

    ''' <summary>
    ''' Sets regTyp to 1 when the registration value matches; the code here never sets it back to 0,
    ''' so a missing key or value leaves it unchanged.
    ''' </summary>
    Public Sub regGetM()
        'レジストリから取り出す（読み込む）
        Dim regkey As Microsoft.Win32.RegistryKey
        ' The key is opened read-only; OpenSubKey returns Nothing when the key does not exist yet.
        regkey = CurrentUser.OpenSubKey("Software\nan\sogo", False)
        '取り出す
        Dim name As String
        If Not regkey Is Nothing Then
            'レジストリの値を取得する
            name = CType(regkey.GetValue(keyname, "non"), String)
            If name = keyatai Then
                regTyp = 1
            End If
            'キ―を閉じる
            regkey.Close()
        End If
    End Sub

    ''' <summary>
    ''' CreateSubKey opens the key, or creates it if absent, so this also works on a first run. It
    ''' does not set regTyp; Dialog1 unlocks the controls itself.
    ''' </summary>
    Public Sub regSetM()
        '書き込み
        Dim regkey As Microsoft.Win32.RegistryKey
        regkey = CurrentUser.CreateSubKey("Software\nan\sogo")

        '書き込む
        regkey.SetValue(keyname, keyatai)
        'キ―を閉じる
        regkey.Close()

    End Sub

    ''' <summary>
    ''' Reads the start date into regDayname. The "non" default tells a first run apart from a
    ''' stored date.
    ''' </summary>
    Public Sub regGetDay()
        '期間制限してる
        Dim regDaykey As Microsoft.Win32.RegistryKey
        regDaykey = CurrentUser.OpenSubKey("Software\nan\sogo", False)
        '取り出す
        Dim Dayname As String
        If Not regDaykey Is Nothing Then
            Dayname = CType(regDaykey.GetValue(keyday, "non"), String)
            If Dayname <> "non" Then
                regDayTyp = 1
                ' The password passed here must match the one in regSetDay, or the same key and IV
                ' are not derived and decryption fails.
                regDayname = DecryptString(Dayname, CStr(1104))
            End If
            'キーを閉じる
            regDaykey.Close()
        End If
    End Sub

    ''' <summary>
    ''' Records the trial start. Date.Today has a midnight time part, so the saved text contains
    ''' both the date and a time of 00:00:00 in the current culture's format.
    ''' </summary>
    Public Sub regSetDay()
        '現在の日時を取得
        Dim DayName As Date
        DayName = Date.Today
        '書き込み
        Dim regDaykey As Microsoft.Win32.RegistryKey
        regDaykey = CurrentUser.CreateSubKey("Software\nan\sogo")

        '暗号化
        Dim DayName_enc As String
        ' The date is formatted in the current culture and later read back with Date.Parse in that
        ' culture.
        DayName_enc = EncryptString(DayName.ToString(), CStr(1104))

        '書き込む
        regDaykey.SetValue(keyday, DayName_enc)
        'キーを閉じる
        regDaykey.Close()

    End Sub


    ''' <summary>
    ''' Picks one of three states: registered, trial running, or trial expired. Only the expired
    ''' state disables controls; the others just set Cmd_Part's caption and tooltip.
    ''' </summary>
    Public Sub pass_Siyo()
        ' パスワード制限
        Call regGetM()
        If regTyp <> 1 Then
            ' 起動するたびにチェックする。
            Call regGetDay()
            ' 期間を日にちで設定
            Dim day As Integer = 15
            ' No stored date means a first run: today is saved, and the full trial length is
            ' shown.
            If regDayTyp <> 1 Then
                ' 実行日を記録
                Call regSetDay()
                Dim reg1 As String = "「LT_CALC2」を使用いただきありがとうございます。" & vbCr & vbCr &
                    " 試用版として起動します。試用期間は「" & day & "」日間です。"
                MessageBox.Show(reg1, "製品情報")
                Form1.Cmd_Part.Text = "試用版解除"
                Form1.ToolTip1.SetToolTip(Form1.Cmd_Part, "試用期間はあと「" & day & "」日間です。製品登録をしてください。") 'ツールチップ
            Else
                Dim NowName As Date
                'システム日付が格納される
                NowName = Date.Today

                'スタートを設定
                Dim StartName As Date
                StartName = Date.Parse(regDayname)
                '制限を外せる期間を追加
                Dim LimitName As Date
                ' The limit is the start plus day (15). For example, with a start on day 0, the
                ' limit falls on day 15.
                LimitName = StartName.AddDays(day)

                '文字列を日付型に変換
                Dim NowN As Date = Date.Parse(CStr(NowName))
                Dim LimitN As Date = Date.Parse(CStr(LimitName))
                '文字列を日付型に変換した日付を引く
                Dim dateDiff As System.TimeSpan = LimitN.Subtract(NowN)
                '引いた日付に.Daysをつけて日付を計算
                Dim LastName As Integer = dateDiff.Days

                ' With a start on day 0, running on day 10 gives LimitName > NowName and LastName
                ' = 15 - 10 = 5. On day 15 or later the check fails and the lockout branch runs,
                ' so the trial covers days 0 to 14.
                If LimitName > NowName Then
                    Dim reg1 As String = "試用版として起動します。試用期間はあと「" & LastName & "」日間です。"
                    MessageBox.Show(reg1, "製品情報")
                    Form1.Cmd_Part.Text = "試用版解除"
                    Form1.ToolTip1.SetToolTip(Form1.Cmd_Part, "試用期間はあと「" & LastName & "」日間です。製品登録をしてください。") 'ツールチップ
                Else
                    Dim reg1 As String = "試用期間「" & day & "」日を過ぎています。パスワードを入手してください。"
                    MessageBox.Show(reg1,
                                     "警告",
                                     MessageBoxButtons.OK,
                                     MessageBoxIcon.Stop)
                    ' 入力を制限する
                    With Form1
                        ' Rows 2 to 9 of both text box groups are disabled, made read-only and
                        ' greyed, and Command12 to Command19 are disabled. Dialog1's OK handler
                        ' reverses exactly these controls.
                        ._Text14_2.Enabled = False
                        ._Text14_3.Enabled = False
                        ._Text14_4.Enabled = False
                        ._Text14_5.Enabled = False
                        ._Text14_6.Enabled = False
                        ._Text14_7.Enabled = False
                        ._Text14_8.Enabled = False
                        ._Text14_9.Enabled = False
                        ._Text14_2.ReadOnly = True
                        ._Text14_3.ReadOnly = True
                        ._Text14_4.ReadOnly = True
                        ._Text14_5.ReadOnly = True
                        ._Text14_6.ReadOnly = True
                        ._Text14_7.ReadOnly = True
                        ._Text14_8.ReadOnly = True
                        ._Text14_9.ReadOnly = True
                        ._Text14_2.BackColor = System.Drawing.ColorTranslator.FromOle(&HE0E0E0)
                        ._Text14_3.BackColor = System.Drawing.ColorTranslator.FromOle(&HE0E0E0)
                        ._Text14_4.BackColor = System.Drawing.ColorTranslator.FromOle(&HE0E0E0)
                        ._Text14_5.BackColor = System.Drawing.ColorTranslator.FromOle(&HE0E0E0)
                        ._Text14_6.BackColor = System.Drawing.ColorTranslator.FromOle(&HE0E0E0)
                        ._Text14_7.BackColor = System.Drawing.ColorTranslator.FromOle(&HE0E0E0)
                        ._Text14_8.BackColor = System.Drawing.ColorTranslator.FromOle(&HE0E0E0)
                        ._Text14_9.BackColor = System.Drawing.ColorTranslator.FromOle(&HE0E0E0)
                        ._Text23_2.Enabled = False
                        ._Text23_3.Enabled = False
                        ._Text23_4.Enabled = False
                        ._Text23_5.Enabled = False
                        ._Text23_6.Enabled = False
                        ._Text23_7.Enabled = False
                        ._Text23_8.Enabled = False
                        ._Text23_9.Enabled = False
                        ._Text23_2.ReadOnly = True
                        ._Text23_3.ReadOnly = True
                        ._Text23_4.ReadOnly = True
                        ._Text23_5.ReadOnly = True
                        ._Text23_6.ReadOnly = True
                        ._Text23_7.ReadOnly = True
                        ._Text23_8.ReadOnly = True
                        ._Text23_9.ReadOnly = True
                        ._Text23_2.BackColor = System.Drawing.ColorTranslator.FromOle(&HE0E0E0)
                        ._Text23_3.BackColor = System.Drawing.ColorTranslator.FromOle(&HE0E0E0)
                        ._Text23_4.BackColor = System.Drawing.ColorTranslator.FromOle(&HE0E0E0)
                        ._Text23_5.BackColor = System.Drawing.ColorTranslator.FromOle(&HE0E0E0)
                        ._Text23_6.BackColor = System.Drawing.ColorTranslator.FromOle(&HE0E0E0)
                        ._Text23_7.BackColor = System.Drawing.ColorTranslator.FromOle(&HE0E0E0)
                        ._Text23_8.BackColor = System.Drawing.ColorTranslator.FromOle(&HE0E0E0)
                        ._Text23_9.BackColor = System.Drawing.ColorTranslator.FromOle(&HE0E0E0)
                        .Command12.Enabled = False
                        .Command13.Enabled = False
                        .Command14.Enabled = False
                        .Command15.Enabled = False
                        .Command16.Enabled = False
                        .Command17.Enabled = False
                        .Command18.Enabled = False
                        .Command19.Enabled = False
                        ' The caption changes to a registration prompt for the locked state.
                        .Cmd_Part.Text = "製品登録"
                        .ToolTip1.SetToolTip(.Cmd_Part, "製品登録をして制限を解除してください。") 'ツールチップ
                    End With
                End If

            End If

        Else
            ' For a registered user, no trial date is read or written.
            Form1.Cmd_Part.Text = "製品情報"
            Form1.ToolTip1.SetToolTip(Form1.Cmd_Part, "バージョンなど製品情報を表示します。") 'ツールチップ
        End If
    End Sub

    '*****************************************************************************
    '***********************************AES256暗号化******************************************
    'AES256(Advanced Encryption Standard)で暗号化する.
    '暗号化する.文字列を変更する.
    Public Function EncryptString(ByVal sourceString As String, ByVal password As String) As String

        'RijndaelManagedオブジェクトを作成
        Dim rijndael As New System.Security.Cryptography.RijndaelManaged()

        '共有キーと初期化ベクタを生成
        '（PasswordDeriveBytesクラスを使用する代わりに、
        'Rfc2898DeriveBytesクラスを使用することも可能）
        Dim key As Byte(), iv As Byte()
        ' RijndaelManaged has a 256-bit key and a 128-bit block by default, so this asks for 32
        ' key bytes and 16 IV bytes.
        GenerateKeyFromPassword(password, rijndael.KeySize, key, rijndael.BlockSize, iv)
        rijndael.Key = key
        rijndael.IV = iv

        '文字列をバイトの配列に
        Dim strBytes As Byte() = System.Text.Encoding.UTF8.GetBytes(sourceString)

        '暗号化する
        Dim encryptor As System.Security.Cryptography.ICryptoTransform = rijndael.CreateEncryptor()
        ' TransformFinalBlock pads the input up to a whole number of 16-byte blocks. For example,
        ' 19 input bytes become 32, which Base64 turns into 44 characters.
        Dim encBytes As Byte() = encryptor.TransformFinalBlock(strBytes, 0, strBytes.Length)
        encryptor.Dispose()

        'バイトの配列を文字列に変換
        Return System.Convert.ToBase64String(encBytes)
    End Function

    '*******************************************************************************

    '****************************************************************************************
    '*****************************AES256解読***********************************************
    Public Function DecryptString(ByVal sourceString As String, ByVal password As String) As String
        'RijndaelManagedオブジェクトを作成
        Dim rijndael As New System.Security.Cryptography.RijndaelManaged()

        '共有キーと初期化ベクタを生成
        '（PasswordDeriveBytesクラスを使用する代わりに、
        'Rfc2898DeriveBytesクラスを使用することも可能）
        Dim key As Byte(), iv As Byte()
        GenerateKeyFromPassword(password,
            rijndael.KeySize, key, rijndael.BlockSize, iv)
        rijndael.Key = key
        rijndael.IV = iv

        '文字列をバイトの配列に戻す
        Dim strBytes As Byte() = System.Convert.FromBase64String(sourceString)

        '復号する
        Dim decryptor As System.Security.Cryptography.ICryptoTransform =
            rijndael.CreateDecryptor()
        ' If the key differs from the one used to encrypt, the padding check usually fails here
        ' with a CryptographicException.
        Dim decBytes As Byte() = decryptor.TransformFinalBlock(strBytes, 0, strBytes.Length)
        decryptor.Dispose()

        '文字列に変換
        Return System.Text.Encoding.UTF8.GetString(decBytes)
    End Function

    ''' <summary>
    ''' The password, the fixed salt and the iteration count together decide the output, so every
    ''' call with the same password yields the same key and IV. That is why decryption can rebuild
    ''' the key without storing it.
    ''' </summary>
    Private Sub GenerateKeyFromPassword(ByVal password As String, ByVal keySize As Integer,
        ByRef key As Byte(), ByVal blockSize As Integer, ByRef iv As Byte())
        'saltを決定する（必ず8バイト以上にすること）
        'テキストで指定する場合は次のようにする
        Dim salt As Byte() = System.Text.Encoding.UTF8.GetBytes("saltは必ず8バイト以上")

        'Rfc2898DeriveBytesオブジェクトを作成する
        Dim deriveBytes As New System.Security.Cryptography.Rfc2898DeriveBytes(password, salt)

        '反復処理回数を指定する デフォルトで1000回
        deriveBytes.IterationCount = 1000

        '共有キーと初期化ベクタを生成する
        key = deriveBytes.GetBytes(keySize \ 8)
        ' GetBytes continues the same derived stream, so the IV is the 16 bytes after the key.
        ' Both callers must ask for the key first and the IV second.
        iv = deriveBytes.GetBytes(blockSize \ 8)
    End Sub

End Module
