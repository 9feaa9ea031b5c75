Imports System.Security.Cryptography
Imports System.Text

Namespace Cryptography

    ''' <summary>
    ''' Triple-DES-Verschlüsselung von Texten. Schlüssel und IV werden aus den übergebenen Texten
    ''' abgeleitet (MD5 des Schlüssels, die ersten 8 Bytes des MD5 des IV); der verschlüsselte
    ''' Text ist Base64.
    ''' </summary>
    Public Class clsTripleDES

        Private ReadOnly moProvider As New TripleDESCryptoServiceProvider

        Public Sub New(ByVal sKey As String, ByVal sIV As String)
            Using oMD5 As New MD5CryptoServiceProvider
                moProvider.Key = oMD5.ComputeHash(Encoding.UTF8.GetBytes(sKey))
                moProvider.IV = oMD5.ComputeHash(Encoding.UTF8.GetBytes(sIV)).Take(8).ToArray
            End Using
        End Sub

        Public Function Encrypt(ByVal sText As String) As String
            Dim abData As Byte() = Encoding.UTF8.GetBytes(If(sText, ""))
            Using oTransform = moProvider.CreateEncryptor()
                Return Convert.ToBase64String(oTransform.TransformFinalBlock(abData, 0, abData.Length))
            End Using
        End Function

        ''' <summary>
        ''' Ein leerer oder nicht entschlüsselbarer Text ergibt "".
        ''' </summary>
        Public Function Decrypt(ByVal sText As String) As String
            Try
                Dim abData As Byte() = Convert.FromBase64String(sText)
                Using oTransform = moProvider.CreateDecryptor()
                    Return Encoding.UTF8.GetString(oTransform.TransformFinalBlock(abData, 0, abData.Length))
                End Using
            Catch ex As Exception
                Return ""
            End Try
        End Function

    End Class

End Namespace
