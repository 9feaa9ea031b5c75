Imports System.Xml

Namespace license

    ''' <summary>
    ''' A licence file: a &lt;licensefile&gt; element holding one signed &lt;license&gt; element per module.
    ''' </summary>
    Public Class clsLicenseFile

        Public ReadOnly Property Licenses As New List(Of clsLicense)

        Public Sub New(xml As String)
            Dim oDoc As New XmlDocument With {.PreserveWhitespace = True, .XmlResolver = Nothing}

            oDoc.LoadXml(xml)
            For Each oLicense As XmlElement In oDoc.DocumentElement.GetElementsByTagName("license")
                Licenses.Add(New clsLicense(oLicense.OuterXml))
            Next
        End Sub

    End Class

End Namespace
