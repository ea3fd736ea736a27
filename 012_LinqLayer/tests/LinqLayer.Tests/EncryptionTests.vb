Imports Xunit

''' <summary>
''' Sensitive contact fields (SSN, board numbers, sync keys) are stored through Encrypt and read
''' back through Decrypt; text that was never encrypted is read back as it is.
''' </summary>
Public Class EncryptionTests

    <Fact>
    Public Sub SensitiveTextIsStoredEncryptedAndReadBack()
        Dim stored = "123-45-6789".Encrypt()

        Assert.NotEqual("123-45-6789", stored)
        Assert.Equal("123-45-6789", stored.Decrypt())
        Assert.Equal("123-45-6789", "123-45-6789".Decrypt())
        Assert.Equal("", CType(Nothing, String).Encrypt().Decrypt())
    End Sub

End Class
