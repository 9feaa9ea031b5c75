Imports System.Security.Cryptography
Imports System.Security.Cryptography.Xml
Imports System.Xml
Imports renralin.framework.license
Imports Xunit

''' <summary>renralin.framework.license: signed plugin licences.</summary>
Public Class LicenseTests
    ''' <summary>
    ''' {0} is filled with the expiry date through String.Format, so each test can choose it.
    ''' </summary>
    Private Const msLicense As String = "<license><module>renralin.plugins.console.crm</module><clients>5</clients><type>2</type><expires>{0}</expires>" &
        "<items><item key=""PromotionCode"">abc1</item></items></license>"

    ''' <summary>Signs a licence with a key that lives only for this test.</summary>
    Private Shared Function msSign(xml As String, key As RSA) As String
        ' Whitespace is kept so that the document that is signed is the same one returned by
        ' OuterXml.
        Dim oDoc As New XmlDocument With {.PreserveWhitespace = True}
        oDoc.LoadXml(xml)
        Dim oSigned As New SignedXml(oDoc) With {.SigningKey = key}
        ' The empty URI signs the whole document; the enveloped transform leaves the Signature
        ' element out of the digest, which is needed because it is appended inside the signed root
        ' below.
        Dim oReference As New Reference("")
        oReference.AddTransform(New XmlDsigEnvelopedSignatureTransform())
        oSigned.AddReference(oReference)
        oSigned.ComputeSignature()
        ' ImportNode is needed because the Signature element belongs to another XmlDocument.
        oDoc.DocumentElement.AppendChild(oDoc.ImportNode(oSigned.GetXml(), True))
        Return oDoc.OuterXml
    End Function

    <Fact>
    Public Sub License_SignedWithAnotherKey_IsRefusedAndItsFieldsRead()
        ' A fresh key that clsLicense does not know, so the signature fails, yet every field is
        ' still read.
        Using oKey As New RSACryptoServiceProvider(2048)
            Dim sXml As String = msSign(String.Format(msLicense, "2099-12-31"), oKey)
            Dim oLicense As New clsLicense(sXml)

            Assert.False(oLicense.bValid)
            Assert.Equal("renralin.plugins.console.crm", oLicense.sModule)
            Assert.Equal(5L, oLicense.lClientLizenzen)
            Assert.Equal("2", oLicense.sLizenztyp)
            Assert.Equal(New Date(2099, 12, 31), oLicense.dtAblaufdatum.Value)
            Assert.Equal("abc1", oLicense.oItemList("PromotionCode"))
            Assert.Equal(sXml, oLicense.sXML)

            ' The second licence has its module changed after signing, and the file yields both
            ' licences in order.
            Dim oFile As New clsLicenseFile("<licensefile>" & sXml & sXml.Replace(".crm<", ".hr<") & "</licensefile>")
            Assert.Equal({"renralin.plugins.console.crm", "renralin.plugins.console.hr"}, oFile.Licenses.Select(Function(l) l.sModule))
            Assert.DoesNotContain(oFile.Licenses, Function(l) l.bValid)
        End Using
    End Sub

    <Fact>
    Public Sub License_TamperedOrExpired_IsRefused()
        Using oKey As New RSACryptoServiceProvider(2048)
            Dim sPublicKey As String = oKey.ToXmlString(False)
            Dim sXml As String = msSign(String.Format(msLicense, "2099-12-31"), oKey)

            ' Raising clients from 5 to 50 after signing breaks the digest.
            Assert.False(New clsLicense(sXml.Replace("<clients>5<", "<clients>50<"), sPublicKey).bValid)
            ' Correctly signed with the key that is checked, but it expired yesterday.
            Assert.False(New clsLicense(msSign(String.Format(msLicense, Today.AddDays(-1).ToString("yyyy-MM-dd")), oKey), sPublicKey).bValid)
            ' The same content with no signature at all.
            Assert.False(New clsLicense(String.Format(msLicense, "2099-12-31"), sPublicKey).bValid)
        End Using
    End Sub
End Class
