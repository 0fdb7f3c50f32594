Imports GarnoTor

Public Class CryptorEngineTests
    <Fact>
    Public Sub EncryptThenDecryptGivesBackTheText()
        Dim cipher = CryptorEngine.Encrypt("secret password", True)
        ' The cipher text must differ from the input.
        Assert.NotEqual("secret password", cipher)
        Assert.Equal("secret password", CryptorEngine.Decrypt(cipher, True))
        ' With False and a sixteen-character key given to both calls, the round trip must still
        ' return the text.
        Assert.Equal("abc", CryptorEngine.Decrypt(CryptorEngine.Encrypt("abc", False, "0123456789abcdef"), False, "0123456789abcdef"))
    End Sub
End Class
