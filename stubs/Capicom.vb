' Stand-in for CAPICOM, a Windows COM library that is not here: the CAPICOM.EncryptedData and
' CAPICOM.HashedData members that Encrypt.vb calls, done with System.Security.Cryptography.
Imports System.Security.Cryptography

<Runtime.InteropServices.ProgId("CAPICOM.EncryptedData")>
Public Class EncryptedData
    ''' <summary>Name 3 is Triple DES, 4 is AES; KeyLength is kept, and every caller passes 0, the largest key.</summary>
    Public Class EncryptionAlgorithm
        Public Name As Integer
        Public KeyLength As Integer
    End Class

    Public ReadOnly Algorithm As New EncryptionAlgorithm
    Public Content As String
    Private m_secret As String

    Public Sub SetSecret(secret As String)
        m_secret = secret
    End Sub

    ''' <summary>Base64 of the algorithm's number, the IV and the encrypted Content.</summary>
    Public Function Encrypt() As String
        Using alg = Create(Algorithm.Name), enc = alg.CreateEncryptor()
            Dim plain = Text.Encoding.Unicode.GetBytes(Content)
            Dim data = enc.TransformFinalBlock(plain, 0, plain.Length)
            Return Convert.ToBase64String({CByte(Algorithm.Name)}.Concat(alg.IV).Concat(data).ToArray())
        End Using
    End Function

    ''' <summary>Sets Content from what Encrypt returned, with the algorithm that it carries.</summary>
    Public Sub Decrypt(encrypted As String)
        Dim all = Convert.FromBase64String(encrypted)
        Using alg = Create(all(0))
            Dim ivLength = alg.BlockSize \ 8
            alg.IV = all.Skip(1).Take(ivLength).ToArray()
            Using dec = alg.CreateDecryptor()
                Content = Text.Encoding.Unicode.GetString(dec.TransformFinalBlock(all, 1 + ivLength, all.Length - 1 - ivLength))
            End Using
        End Using
    End Sub

    ''' <summary>The algorithm with its largest key, made from the secret.</summary>
    Private Function Create(name As Integer) As SymmetricAlgorithm
        Dim alg As SymmetricAlgorithm = If(name = 3, TripleDES.Create(), Aes.Create())
        Using sha = SHA256.Create()
            alg.Key = sha.ComputeHash(Text.Encoding.Unicode.GetBytes(m_secret)).Take(alg.LegalKeySizes(0).MaxSize \ 8).ToArray()
        End Using
        Return alg
    End Function
End Class

<Runtime.InteropServices.ProgId("CAPICOM.HashedData")>
Public Class HashedData
    ''' <summary>0 is SHA-1, the one algorithm that callers ask for.</summary>
    Public Algorithm As Integer
    Private m_hash As Byte()

    Public Sub Hash(data As Byte())
        Using sha = SHA1.Create()
            m_hash = sha.ComputeHash(data)
        End Using
    End Sub

    ''' <summary>The hash in hexadecimal.</summary>
    Public ReadOnly Property Value As String
        Get
            Return BitConverter.ToString(m_hash).Replace("-", "")
        End Get
    End Property
End Class
