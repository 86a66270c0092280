''' <summary>
''' Wraps the CAPICOM COM library to encrypt, decrypt and hash data for the rest of the program.
''' EncryptS and DecriptS form one pair: content is encrypted with the caller's password and then
''' again with the module key cstKEY, and decryption removes these layers in reverse order. Encrypt
''' and Decript form a single-layer pair whose password is lengthened with characters from cstKEY
''' and from the string DecriptS recovers from g_varCrSerialNum and gPW, so both sides need the same
''' values of those globals. The four cipher functions turn errors into a numbered message box and
''' an empty result, and the SHA1 functions return an empty string when hashing fails.
''' </summary>
Module Encrypt

    '----------------------------------------------------------------------
    '   機能    暗号化処理
    '   引数    [IN] pw_
    '           [IN] src_data
    '----------------------------------------------------------------------
    '   定数（相対関係）
    '----------------------------------------------------------------------
    '   対称暗号化クラスで使用されるアルゴリズムの定数

    ' RC2 対称暗号化アルゴリズム
    Private Const CAPICOM_ENCRYPTION_ALGORITHM_RC2 = 0

    ' RC4 対称暗号化アルゴリズム
    Private Const CAPICOM_ENCRYPTION_ALGORITHM_RC4 = 1

    ' DES 対称暗号化アルゴリズム
    Private Const CAPICOM_ENCRYPTION_ALGORITHM_DES = 2

    ' 3-DES 対称暗号化アルゴリズム
    Private Const CAPICOM_ENCRYPTION_ALGORITHM_3DES = 3

    ' AES 対称暗号化アルゴリズム
    Private Const CAPICOM_ENCRYPTION_ALGORITHM_AES = 4

    '   鍵長に関する定数
    Private Const CAPICOM_ENCRYPTION_KEY_LENGTH_MAXIMUM = 0
    Private Const CAPICOM_ENCRYPTION_KEY_LENGTH_40_BITS = 1
    Private Const CAPICOM_ENCRYPTION_KEY_LENGTH_56_BITS = 2
    Private Const CAPICOM_ENCRYPTION_KEY_LENGTH_128_BITS = 3
    Private Const CAPICOM_ENCRYPTION_KEY_LENGTH_192_BITS = 4
    Private Const CAPICOM_ENCRYPTION_KEY_LENGTH_256_BITS = 5

    '----------------------------------------------------------------------
    '   変数（相対関係）
    '----------------------------------------------------------------------

    Private Const cstKEY_LEN As Integer = 64
    ' 暗号化（複合化）キー
    Private Const cstKEY As String = "YOUR_ENCRYPTION_KEY_PLACEHOLDER_0123456789"

    Private Const CAPICOM_ENCODE_BINARY = 1


    ''' <summary>
    ''' Encrypts in two passes, first 3DES keyed by pw_ and then AES keyed by cstKEY over that
    ''' ciphertext, so only DecriptS, which removes the cstKEY layer first, can read the result. An
    ''' empty src_data returns an empty string without encrypting.
    ''' </summary>
    Public Function EncryptS(ByVal pw_ As String, src_data As Object) As Object


        Dim wPw As String
        Dim wEncStr As Object
        Dim EncObj As Object

        wPw = pw_
        On Error GoTo L0

        If src_data = "" Then
            EncryptS = ""
            Exit Function
        End If

        ' 暗号化
        EncObj = CreateObject("CAPICOM.EncryptedData")

        ' アルゴリズムを指定する
        EncObj.Algorithm.Name = CAPICOM_ENCRYPTION_ALGORITHM_3DES

        ' キー長を設定する
        EncObj.Algorithm.KeyLength = CAPICOM_ENCRYPTION_KEY_LENGTH_MAXIMUM

        ' キーとなるパスワードを設定する
        EncObj.SetSecret(wPw)

        ' 内容に文字列を設定する
        EncObj.content = src_data

        ' The first ciphertext is held in wEncStr because assigning content below replaces what
        ' EncObj holds.
        wEncStr = EncObj.Encrypt
        ' アルゴリズムを指定する
        EncObj.Algorithm.KeyLength = CAPICOM_ENCRYPTION_KEY_LENGTH_MAXIMUM
        EncObj.Algorithm.Name = CAPICOM_ENCRYPTION_ALGORITHM_AES

        EncObj.SetSecret(cstKEY)

        EncObj.content = wEncStr
        EncryptS = EncObj.Encrypt

        ' オブジェクトを破棄する
        EncObj = Nothing

        Exit Function

' Any error above lands here, so the caller gets an empty string, the same result as an empty
' input.
L0:
        wPw = ""
        ' エラーメッセージを表示する
        MsgBox("アプリケーションエラー：001", vbCritical)

        EncryptS = wPw
        Exit Function

    End Function

    ''' <summary>
    ''' Single AES pass keyed by pw_, or by a longer password derived from it when g_varCrSerialNum
    ''' is set; Decript must derive the same password to read the result.
    ''' </summary>
    Public Function Encrypt(ByVal pw_ As String, src_data As Object) As Object


        Dim wPw As String
        wPw = pw_
        Dim wEncStr As Object
        Dim EncObj As Object
        Dim caStr As String
        Dim pStr() As String

        On Error GoTo L0

        If src_data = "" Then
            Encrypt = ""
            Exit Function
        End If

        If g_varCrSerialNum <> "" Then
            ' If this inner call fails, DecriptS shows message 003 and returns an empty string;
            ' the hex parse of an empty slice then raises an error, so message 002 follows.
            caStr = DecriptS(gPW, g_varCrSerialNum)
            ' Single characters of caStr are read as hex digits and used as positions. Example:
            ' pw_ "ab", with caStr characters 17, 18 and 19 being "4", "Z" and "2", gives the 4th
            ' character of cstKEY, "ab", caStr characters 2 to 4, and "Z": seven characters. A
            ' digit of 0 makes Mid raise an error, since the start must be at least 1.
            wPw = Mid(cstKEY, CInt("&H" & Mid(caStr, 17, 1)), 1) & wPw & Mid(caStr, CInt("&H" & Mid(caStr, 19, 1)), 3) & Mid(caStr, 18, 1)
            ' Wraps the previous result between another cstKEY character, three caStr characters
            ' and one more caStr character, then repeats it, so the seven-character example grows
            ' to 19 characters.
            pStr = {Mid(cstKEY, CInt("&H" & Mid(caStr, 23, 1)), 1), wPw, Mid(caStr, CInt("&H" & Mid(caStr, 21, 1)), 3), Mid(caStr, 22, 1), wPw}
            wPw = String.Concat(pStr)
        End If

        ' 暗号化
        EncObj = CreateObject("CAPICOM.EncryptedData")

        wEncStr = src_data

        ' キー長を設定する
        EncObj.Algorithm.KeyLength = CAPICOM_ENCRYPTION_KEY_LENGTH_MAXIMUM

        ' 暗号方式を設定する
        EncObj.Algorithm.Name = CAPICOM_ENCRYPTION_ALGORITHM_AES

        ' パスワードを設定する
        EncObj.SetSecret(wPw)

        ' 内容を設定する
        EncObj.content = wEncStr

        ' 暗号化をする
        Encrypt = EncObj.Encrypt

        ' オブジェクトを破棄する
        EncObj = Nothing
        Exit Function

L0:
        wPw = ""
        ' エラーメッセージを表示する
        MsgBox("アプリケーションエラー：002", vbCritical)

        Encrypt = wPw
        Exit Function
    End Function

    ''' <summary>
    ''' Reverses EncryptS. Nothing, an empty string, DBNull or any value whose length is 0 returns
    ''' DefaultRet; an error returns an empty string rather than DefaultRet.
    ''' </summary>
    Public Function DecriptS(ByVal pw_ As String, enc_data As Object, Optional ByVal DefaultRet As Object = "") As Object

        Dim wPw As String
        wPw = pw_

        Dim wEncStr As Object
        Dim EncObj As Object
        Dim results As Object

        On Error GoTo L0

        If enc_data Is Nothing Then
            DecriptS = DefaultRet
            Exit Function
        End If

        If enc_data.GetType().Name = "String" Then
            If enc_data = "" Then
                DecriptS = DefaultRet
                Exit Function
            End If
        ElseIf enc_data.GetType().Name = "DBNull" Then
            DecriptS = DefaultRet
            Exit Function
        End If
        ' Length is late-bound, so it works for strings and arrays; a value without that member
        ' raises an error and goes to L0.
        If enc_data.length = 0 Then
            DecriptS = DefaultRet
            Exit Function
        End If

        EncObj = CreateObject("CAPICOM.EncryptedData")

        ' キー長を設定する
        EncObj.Algorithm.KeyLength = CAPICOM_ENCRYPTION_KEY_LENGTH_MAXIMUM
        EncObj.SetSecret(cstKEY)

        ' The outer layer is removed with cstKEY first; its plaintext is the 3DES ciphertext that
        ' the second Decrypt opens with pw_.
        EncObj.Decrypt(enc_data)
        wEncStr = EncObj.content

        ' パスワードを設定する
        EncObj.SetSecret(wPw)
        EncObj.Decrypt(wEncStr)
        results = EncObj.content

        ' オブジェクトを破棄する
        EncObj = Nothing
        DecriptS = results
        Exit Function

L0:
        wPw = ""
        ' エラーメッセージを表示する
        MsgBox("アプリケーションエラー：003", vbCritical)
        DecriptS = wPw
        Exit Function

    End Function

    ''' <summary>
    ''' Opens what Encrypt produced, using the same password derivation from g_varCrSerialNum and
    ''' gPW. If those globals differ from when Encrypt ran, the derived password differs and the
    ''' error path returns an empty string.
    ''' </summary>
    Public Function Decript(ByVal pw_ As String, enc_data As Object, Optional ByVal DefaultRet As Object = "") As Object

        Dim wPw As String
        wPw = pw_

        Dim wEncStr As Object
        Dim EncObj As Object
        Dim results As Object
        Dim caStr As String
        Dim pStr() As String

        On Error GoTo L0

        If enc_data = "" Then
            Decript = DefaultRet
            Exit Function
        End If
        If g_varCrSerialNum <> "" Then
            caStr = DecriptS(gPW, g_varCrSerialNum)
            wPw = Mid(cstKEY, CInt("&H" & Mid(caStr, 17, 1)), 1) & wPw & Mid(caStr, CInt("&H" & Mid(caStr, 19, 1)), 3) & Mid(caStr, 18, 1)
            pStr = {Mid(cstKEY, CInt("&H" & Mid(caStr, 23, 1)), 1), wPw, Mid(caStr, CInt("&H" & Mid(caStr, 21, 1)), 3), Mid(caStr, 22, 1), wPw}
            wPw = String.Concat(pStr)
        End If

        EncObj = CreateObject("CAPICOM.EncryptedData")

        ' キー長を設定する
        EncObj.Algorithm.KeyLength = CAPICOM_ENCRYPTION_KEY_LENGTH_MAXIMUM

        wEncStr = enc_data
        EncObj.SetSecret(wPw)
        EncObj.Decrypt(wEncStr)
        results = EncObj.content

        ' オブジェクトを破棄する
        EncObj = Nothing
        Decript = results
        Exit Function

L0:
        wPw = ""
        ' エラーメッセージを表示する
        MsgBox("アプリケーションエラー：004", vbCritical)
        Decript = wPw
        Exit Function

    End Function


    ''' <summary>
    ''' Hashes strText with a fixed suffix appended, using its Shift-JIS bytes, so a stored value
    ''' matches only while the suffix and the encoding stay the same.
    ''' </summary>
    Public Function EncSHA1(ByVal strText As String) As String

        ' SHA1  ハッシュアルゴリズム　読込

        On Error Resume Next

        Dim bytData() As Byte
        Dim HshObj As Object
        Dim wStr As String
        wStr = ""

        'バイト配列に変換
        bytData = System.Text.Encoding.GetEncoding("Shift-jis").GetBytes(strText & "YOUR_HASH_SALT")

        'ハッシュ化オブジェクトの作成
        HshObj = CreateObject("CAPICOM.HashedData")
        ' Under Resume Next, Err keeps the first error until it is cleared, so this check and the
        ' one after hash also catch failures in earlier steps, such as setting Algorithm.
        If Err.Number <> 0 Then
            wStr = ""
            'ハッシュ化オブジェクトの破棄
            HshObj = Nothing
            EncSHA1 = wStr
            Exit Function
        End If

        'アルゴリズムの指定　CAPICOM_HASH_ALGORITHM_SHA1
        HshObj.Algorithm = 0

        'ハッシュ化処理の実行
        HshObj.hash(bytData)
        If Err.Number <> 0 Then
            wStr = ""
            'ハッシュ化オブジェクトの破棄
            HshObj = Nothing
            EncSHA1 = wStr
            Exit Function
        End If

        ' If reading Value fails, execution resumes and wStr stays empty.
        wStr = HshObj.Value

        'ハッシュ化オブジェクトの破棄
        HshObj = Nothing
        EncSHA1 = wStr
        Exit Function

    End Function

    ''' <summary>
    ''' Hashes a byte array after appending four zero bytes. A Nothing array raises its error before
    ''' On Error Resume Next is in force, so it reaches the caller.
    ''' </summary>
    Public Function EncSHA1_byte(ByVal bytData() As Byte) As String

        'SHA1  ハッシュアルゴリズム　読込

        Dim bytOrgLen As Long
        bytOrgLen = bytData.Length

        ' ReDim Preserve builds a new array for this local parameter, so the caller's array keeps
        ' its length. For 10 input bytes, indexes 10 to 13 become zero and 14 bytes are hashed.
        ReDim Preserve bytData(bytOrgLen + 3)
        bytData(bytOrgLen) = &H0
        bytData(bytOrgLen + 1) = &H0
        bytData(bytOrgLen + 2) = &H0
        bytData(bytOrgLen + 3) = &H0

        On Error Resume Next

        Dim HshObj As Object
        Dim wStr As String
        wStr = ""

        'ハッシュ化オブジェクトの作成
        HshObj = CreateObject("CAPICOM.HashedData")
        If Err.Number <> 0 Then
            wStr = ""
            'ハッシュ化オブジェクトの破棄
            HshObj = Nothing
            EncSHA1_byte = wStr
            Exit Function
        End If

        'アルゴリズムの指定　CAPICOM_HASH_ALGORITHM_SHA1
        HshObj.Algorithm = 0

        'ハッシュ化処理の実行
        HshObj.hash(bytData)
        If Err.Number <> 0 Then
            wStr = ""
            'ハッシュ化オブジェクトの破棄
            HshObj = Nothing
            EncSHA1_byte = wStr
            Exit Function
        End If

        wStr = HshObj.Value

        'ハッシュ化オブジェクトの破棄
        HshObj = Nothing

        EncSHA1_byte = wStr
        Exit Function


    End Function

End Module
