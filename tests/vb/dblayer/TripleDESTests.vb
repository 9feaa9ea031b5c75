Imports bravovel.globals.shared.Cryptography
Imports Xunit

Namespace dblayer

    Public Class TripleDESTests

        <Fact>
        Public Sub EncryptedTextComesBackOnlyWithTheSameKey()
            Dim sCipher As String = New clsTripleDES("ApplicationFramework#001", "$crypt#2").Encrypt("Kennwort äöü")
            Assert.NotEqual("Kennwort äöü", sCipher)
            Assert.Equal("Kennwort äöü", New clsTripleDES("ApplicationFramework#001", "$crypt#2").Decrypt(sCipher))
            Assert.NotEqual("Kennwort äöü", New clsTripleDES("ApplicationFramework#002", "$crypt#2").Decrypt(sCipher))
            Assert.Equal("", New clsTripleDES("ApplicationFramework#001", "$crypt#2").Decrypt(""))
        End Sub

    End Class

End Namespace
