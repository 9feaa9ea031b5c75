Imports System.Globalization
Imports System.Security.Cryptography
Imports System.Security.Cryptography.Xml
Imports System.Xml

Namespace license

    ''' <summary>
    ''' A plugin licence: an XML document signed with an enveloped XML signature (RSA), e.g.
    ''' &lt;license&gt;&lt;module&gt;renralin.plugins.console.crm&lt;/module&gt;&lt;clients&gt;5&lt;/clients&gt;&lt;type&gt;1&lt;/type&gt;
    ''' &lt;expires&gt;2030-12-31&lt;/expires&gt;&lt;items&gt;&lt;item key="PromotionCode"&gt;X&lt;/item&gt;&lt;/items&gt;&lt;Signature .../&gt;&lt;/license&gt;.
    ''' The fields are read whether or not the signature holds; bValid tells whether it does.
    ''' </summary>
    Public Class clsLicense

        Public ReadOnly Property sXML As String
        Public ReadOnly Property sModule As String = ""
        Public ReadOnly Property lClientLizenzen As Long
        Public ReadOnly Property sLizenztyp As String = ""
        ''' <summary>Nothing when the licence does not expire.</summary>
        Public ReadOnly Property dtAblaufdatum As Date?
        Public ReadOnly Property oItemList As New Dictionary(Of String, String)
        ''' <summary>True when the signature verifies against the public key and the licence has not expired.</summary>
        Public ReadOnly Property bValid As Boolean

        Public Sub New(xml As String)
            Me.New(xml, mdlPublicKey.sXmlPublicKey())
        End Sub

        Public Sub New(xml As String, publicKeyXml As String)
            Dim oDoc As New XmlDocument With {.PreserveWhitespace = True, .XmlResolver = Nothing}

            sXML = xml
            Try
                oDoc.LoadXml(xml)
            Catch ex As XmlException
                Return
            End Try

            Dim oRoot As XmlElement = oDoc.DocumentElement
            sModule = If(oRoot("module")?.InnerText, "").Trim()
            sLizenztyp = If(oRoot("type")?.InnerText, "").Trim()
            Long.TryParse(oRoot("clients")?.InnerText, lClientLizenzen)
            Dim dtExpires As Date
            If Date.TryParseExact(oRoot("expires")?.InnerText, "yyyy-MM-dd", CultureInfo.InvariantCulture, DateTimeStyles.None, dtExpires) Then dtAblaufdatum = dtExpires
            If oRoot("items") IsNot Nothing Then
                For Each oItem As XmlElement In oRoot("items").GetElementsByTagName("item")
                    oItemList(oItem.GetAttribute("key")) = oItem.InnerText
                Next
            End If

            bValid = mbCheckSignature(oDoc, publicKeyXml) AndAlso (dtAblaufdatum Is Nothing OrElse Today <= dtAblaufdatum.Value)
        End Sub

        ''' <summary>
        ''' Exactly one signature, with one reference that covers the whole document, verified
        ''' with the given RSA public key.
        ''' </summary>
        Private Shared Function mbCheckSignature(oDoc As XmlDocument, publicKeyXml As String) As Boolean
            Dim oSignatures As XmlNodeList = oDoc.GetElementsByTagName("Signature", SignedXml.XmlDsigNamespaceUrl)
            If oSignatures.Count <> 1 Then Return False

            Try
                Dim oSigned As New SignedXml(oDoc)
                oSigned.LoadXml(CType(oSignatures(0), XmlElement))
                If oSigned.SignedInfo.References.Count <> 1 OrElse CType(oSigned.SignedInfo.References(0), Reference).Uri <> "" Then Return False

                Using oKey As New RSACryptoServiceProvider()
                    oKey.FromXmlString(publicKeyXml)
                    Return oSigned.CheckSignature(oKey)
                End Using
            Catch ex As CryptographicException
                Return False
            End Try
        End Function

    End Class

End Namespace
