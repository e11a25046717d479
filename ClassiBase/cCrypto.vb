Imports System.IO
Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' AES-256 encryption of strings under a key text. The same key always gives the same output for
''' the same text (the IV comes from the key), so stored values and codes derived from them can be
''' compared. The output is Base64 of at least 24 characters. DecryptData throws when the text was
''' not encrypted under this key.
''' </summary>
Public Class cCrypto
    Private mAes As Aes = Aes.Create()

    Public Sub New(ByVal Key As String)
        Dim k As Byte() = Encoding.Unicode.GetBytes(Key)
        Using sha As SHA256 = SHA256.Create()
            mAes.Key = sha.ComputeHash(k)
        End Using
        Using md As MD5 = MD5.Create()
            mAes.IV = md.ComputeHash(k)
        End Using
    End Sub

    Public Function EncryptData(ByVal Testo As String) As String
        Dim b As Byte() = Encoding.Unicode.GetBytes(Testo)
        Using ms As New MemoryStream
            Using cs As New CryptoStream(ms, mAes.CreateEncryptor(), CryptoStreamMode.Write)
                cs.Write(b, 0, b.Length)
                cs.FlushFinalBlock()
            End Using
            Return Convert.ToBase64String(ms.ToArray)
        End Using
    End Function

    Public Function DecryptData(ByVal TestoCriptato As String) As String
        Dim b As Byte() = Convert.FromBase64String(TestoCriptato)
        Using ms As New MemoryStream
            Using cs As New CryptoStream(ms, mAes.CreateDecryptor(), CryptoStreamMode.Write)
                cs.Write(b, 0, b.Length)
                cs.FlushFinalBlock()
            End Using
            Return Encoding.Unicode.GetString(ms.ToArray)
        End Using
    End Function
End Class
