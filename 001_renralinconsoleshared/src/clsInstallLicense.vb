Imports System.Xml
Imports renralin.framework.license
Imports renralin.framework
Imports bravovel.globals.[shared].Database
Imports bravovel.globals.[shared].Misc

''' <summary>
''' Holds no state of its own. GetInstance lazily creates one shared instance, while the public
''' constructor still allows separate instances.
''' </summary>
Public Class clsInstallLicense
    ' {* Singleton-Pattern
    Private Shared moInstance As clsInstallLicense = Nothing

    Public Sub New()
    End Sub

    Public Shared Function GetInstance() As clsInstallLicense
        If moInstance Is Nothing Then
            moInstance = New clsInstallLicense
        End If
        Return moInstance
    End Function
    ' *}

    Public Function InstallLicense(ByVal LicenseFiles() As String) As Boolean
        ' Starts True, so an empty array succeeds. And, unlike AndAlso, keeps installing the
        ' remaining files after one fails, and the result is False if any file failed.
        Dim LicenseResult As Boolean = True
        For Each lc As String In LicenseFiles
            LicenseResult = LicenseResult And Me.InstallLicense(lc)
        Next
        Return LicenseResult
    End Function


    ''' <summary>
    ''' Installation der Lizenz aus einer Lizenzdatei.
    ''' </summary>
    Public Function InstallLicense(ByVal LicenseFile As String) As Boolean
        Dim ReturnValue As Boolean = False
        ' A missing file yields False without raising an exception.
        If IO.File.Exists(LicenseFile) Then
            Dim doc As New XmlDocument
            ' With no resolver, DTDs or external entities referenced by the file are not fetched
            ' while it loads.
            doc.XmlResolver = Nothing
            doc.Load(LicenseFile)
            ' Exactly one licensefile element marks a container holding several licenses. Any
            ' other document is read as a single license and checked against the XML public key.
            If doc.GetElementsByTagName("licensefile").Count = 1 Then
                Dim lic As New clsLicenseFile(doc.InnerXml)
                ReturnValue = Me.InstallLicense(lic)
            Else
                Dim lic As New clsLicense(doc.OuterXml, sXmlPublicKey())
                ReturnValue = Me.InstallLicense(lic)
            End If
        End If
        Return ReturnValue
    End Function


    ''' <summary>
    ''' Installation der Lizenz aus einer Lizenzdatei.
    ''' </summary>
    Public Function InstallLicense(ByVal LicenseFile As clsLicenseFile) As Boolean
        ' Each license in the container is installed even after an earlier one fails, and an empty
        ' container counts as success.
        Dim ReturnValue As Boolean = True
        For Each License As clsLicense In LicenseFile.Licenses
            ReturnValue = ReturnValue And InstallLicense(License)
        Next
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Installation der Lizenz
    ''' </summary>
    ''' <param name="License">Lizenzobject</param>
    ''' <returns>TRUE, wenn die Lizenz gültig ist und installiert wurde.</returns>
    Public Function InstallLicense(ByVal License As clsLicense) As Boolean
        Dim Insert As Boolean = False

        ' Neue Lizenz einfügen, wenn keine mit dem Modulnamen vorhanden ist
        ' Wenn neu gültig, ok
        ' Wenn vorhanden: Update in der APP_Licenses-Tabelle

        Dim sLicenseInDB As DataRow = goData.oAppData.oLookupRow("APP_Licenses", "Plugin = " & gsSQLString(License.sModule))
        ' The lookup by module name decides both whether to write at all and, below, whether to
        ' INSERT or UPDATE.
        If Not sLicenseInDB Is Nothing Then
            Dim oValidLicense As clsLicense
            Dim sLicenseXMLFromDB As String = CStr(GlobalMisc.Nz(goData.oAppData.oLookup("License", "APP_Licenses", "Plugin = " & gsSQLString(License.sModule), Nothing), ""))
            ' A stored row with a non-empty license is replaced only when the new license reports
            ' itself valid. A row with an empty license, or no row at all, is always written.
            If sLicenseXMLFromDB <> "" Then
                oValidLicense = New clsLicense(sLicenseXMLFromDB)
                If License.bValid Then
                    Insert = True
                End If
            Else
                Insert = True
            End If
        Else
            Insert = True
        End If

        If Insert Then
            Dim fehler As Exception = Nothing
            Dim sSQL As String
            If sLicenseInDB Is Nothing Then
                sSQL = "INSERT INTO APP_Licenses (Plugin, License) VALUES ({0}, {1})"
            Else
                sSQL = "UPDATE APP_Licenses SET License = {1} WHERE Plugin = {0}"
            End If
            sSQL = String.Format(sSQL, gsSQLString(License.sModule), gsSQLString(License.sXML))
            ' The result of the database write becomes the method's result.
            Return goData.oAppData.bExecSQL(sSQL, fehler)

        End If
        ' Reached only when a stored license exists and the new one is not valid. Nothing is
        ' written, and True is still returned.
        Return True
    End Function

End Class
