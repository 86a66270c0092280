Imports Xunit

''' <summary>
''' These tests check that text survives a round trip through the Encrypt helpers, and that the
''' EncryptedData class can read what Encrypt.Encrypt writes for the same password.
''' </summary>
Public Class EncryptTests
    <Fact>
    Public Sub EncryptedTextComesBackWithTheSamePassword()
        Dim encrypted = Encrypt.EncryptS("pass", "text to hide")
        Assert.NotEqual("text to hide", encrypted)
        Assert.Equal("text to hide", Encrypt.DecriptS("pass", encrypted))
        Assert.Equal("text to hide", Encrypt.Decript("", Encrypt.Encrypt("", "text to hide")))
        Dim withPassword As New EncryptedData
        withPassword.SetSecret("pass")
        ' Decrypting Encrypt.Encrypt's output with EncryptedData means both must share one format:
        ' Base64 of an algorithm byte, then the IV, then the ciphertext.
        withPassword.Decrypt(Encrypt.Encrypt("pass", "text to hide"))
        Assert.Equal("text to hide", withPassword.Content)
        Assert.Equal("text to hide", Encrypt.Decript("pass", Encrypt.Encrypt("pass", "text to hide")))
        Assert.Equal("", Encrypt.EncryptS("pass", ""))
    End Sub

    <Fact>
    Public Sub EncSHA1GivesASha1InHexadecimal()
        Dim hash = Encrypt.EncSHA1("text")
        ' Forty upper-case hex digits are the 20 bytes of a SHA-1 hash, written with no
        ' separators.
        Assert.Matches("^[0-9A-F]{40}$", hash)
        Assert.NotEqual(hash, Encrypt.EncSHA1("other text"))
        Assert.Matches("^[0-9A-F]{40}$", Encrypt.EncSHA1_byte({1, 2, 3}))
    End Sub
End Class

Public Class EncodeTests
    <Fact>
    Public Sub EncodedTextComesBackWithTheSameKey()
        Dim encoded As Byte() = Encode.encStr("key", "text to hide")
        ' The encoded bytes must differ from the plain UTF-16 bytes, so encStr may not hand the
        ' text back unchanged.
        Assert.NotEqual(Text.Encoding.Unicode.GetBytes("text to hide"), encoded)
        Assert.Equal("text to hide", Encode.decStr("key", encoded))
    End Sub
End Class

Public Class CommonTests
    ' Worked out by hand: the serial's digits give Index1 = 9, 13, 3, 12, so Index1(1) Mod 3 = 1,
    ' and pieces such as ShiftChar(serial, 12, 9) on "1" fall back to "52".
    Public Const Serial As String = "3A7F0C92B5E1D4068C2B"
    Public Const Expected As String = "52q958lg4Fp5254fn"

    <Fact>
    Public Sub EncPassWdEncodesThePasswordWithTheSerial()
        Assert.Equal(Expected, Common.EncPassWd("secret12", Serial))
        ' With the serial one character shorter, EncPassWd is expected to return an empty string.
        Assert.Equal("", Common.EncPassWd("secret12", Serial.Substring(1)))
    End Sub
End Class
