Imports ClassiBase
Imports Xunit

Public Class CryptoTests
    <Fact>
    Public Sub StoredPasswordDecryptsUnderTheSameKey()
        ' Two separate instances built from the same key string, so decryption rests on the key
        ' alone and not on state kept in one object.
        Dim c As New cCrypto("<CHIAVE_CRITTOGRAFIA>")
        Dim enc As String = c.EncryptData("Pàssw0rd")
        Assert.NotEqual("Pàssw0rd", enc)
        Assert.Equal("Pàssw0rd", New cCrypto("<CHIAVE_CRITTOGRAFIA>").DecryptData(enc))
    End Sub

    <Fact>
    Public Sub AnotherKeyDoesNotDecrypt()
        Dim enc As String = New cCrypto("<CRYPTO_KEY>").EncryptData("ABCD-1234")
        Dim other As String = Nothing
        ' A wrong key may throw CryptographicException or yield other text; either way the test
        ' passes, since other stays Nothing when it throws.
        Try
            other = New cCrypto("elfo").DecryptData(enc)
        Catch ex As Security.Cryptography.CryptographicException
        End Try
        Assert.NotEqual("ABCD-1234", other)
    End Sub

    <Fact>
    Public Sub MachineCodeIsStableAndLongEnoughForTwentyCharacters()
        ' cAttivazione takes the first and last 10 characters, even of a short text
        Dim a As String = New cCrypto("<CRYPTO_KEY>").EncryptData("")
        Assert.True(a.Length >= 20)
        ' The same empty input under the same key gives the same text, and another key gives
        ' different text.
        Assert.Equal(a, New cCrypto("<CRYPTO_KEY>").EncryptData(""))
        Assert.NotEqual(a, New cCrypto("CRYPTO_KEY_PLACEHOLDER").EncryptData(""))
    End Sub
End Class
