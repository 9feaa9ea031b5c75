Imports System.Security.Cryptography
Imports System.Text

Namespace license

    ''' <summary>
    ''' The public key that every plugin licence is verified against.
    ''' </summary>
    Public Module mdlPublicKey

        ''' <summary>
        ''' An RSA public key (exponent 65537) whose modulus is 2048 bits of SHA-512 hashes of fixed
        ''' texts, with the top and the lowest bit set. Nobody knows the factors of such a number, so
        ''' no private key exists for it and no licence signature verifies against it.
        ''' </summary>
        Public Function sXmlPublicKey() As String
            Dim abModulus As New List(Of Byte)

            Using oSha As SHA512 = SHA512.Create()
                For i As Integer = 0 To 3
                    abModulus.AddRange(oSha.ComputeHash(Encoding.ASCII.GetBytes("renralin.framework licence key modulus, block " & i)))
                Next
            End Using
            abModulus(0) = abModulus(0) Or CByte(&H80)
            abModulus(abModulus.Count - 1) = abModulus(abModulus.Count - 1) Or CByte(1)

            Return "<RSAKeyValue><Modulus>" & Convert.ToBase64String(abModulus.ToArray()) & "</Modulus><Exponent>AQAB</Exponent></RSAKeyValue>"
        End Function

    End Module

End Namespace
