Imports ICSharpCode.SharpZipLib.Zip
Imports System.IO
Imports renralin.framework

Public Class clsInstallPackage
    Private Shared moInstance As clsInstallPackage

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Shares one lazily created instance. InstallPackage keeps all its working state in locals, so
    ''' repeated calls do not interfere through fields.
    ''' </summary>
    Public Shared Function GetInstance() As clsInstallPackage
        If moInstance Is Nothing Then
            moInstance = New clsInstallPackage
        End If
        Return moInstance
    End Function

    ''' <summary>
    ''' Extracts a package archive into a new Install_ folder below the application start path and
    ''' installs it folder by folder. Entries are grouped by the archive folder they sit in, and
    ''' each group is handed to mProceedPlugin when the next folder starts or the archive ends.
    ''' Returns False if the archive is missing or any group fails, but later groups are still
    ''' processed.
    ''' </summary>
    Public Function InstallPackage(ByVal sFileName As String) As Boolean
        Dim zippedfile As ZipInputStream
        Dim target As FileStream

        Dim sPath As String
        Dim sPathName As String = ""

        Dim sEntryFilename As String
        Dim sTargetname As String

        ' An upper bound of 4097 gives a 4098-byte copy buffer.
        Dim oBuffer(4097) As Byte
        Dim lRead As Integer
        Dim oFiles As List(Of String)
        Dim oScriptFiles As List(Of String)

        Dim sActivePlugin As String = ""
        Dim sLicenseFile As String = ""

        Dim result As Boolean = True

        ' The timestamp down to the second gives each run its own folder. The folder is created
        ' even when the archive file does not exist.
        sPath = Path.Combine(Application.StartupPath, "Install_" & Now.ToString("yyyyMMddHHmmss"))
        Directory.CreateDirectory(sPath)

        If File.Exists(sFileName) Then

            oFiles = New List(Of String)
            oScriptFiles = New List(Of String)

            zippedfile = New ZipInputStream(File.OpenRead(sFileName))
            Try
                Dim ze As ZipEntry
                ze = zippedfile.GetNextEntry()
                Do Until ze Is Nothing


                    If ze.IsFile Then
                        ' A folder change flushes the group collected so far. Example: for
                        ' Foo/Foo.dll, Foo/a.sql, Bar/Bar.dll, the first entry flushes the empty
                        ' root group, which does nothing and succeeds. Bar/Bar.dll then flushes
                        ' Foo with Foo.dll as plugin and a.sql as script. If a folder's entries
                        ' are not contiguous, that folder is processed as several separate groups.
                        If sPathName <> Path.GetDirectoryName(ze.Name) Then
                            ' Plugin installieren
                            If Not mProceedPlugin(sPathName, sActivePlugin, sLicenseFile, oFiles, oScriptFiles) Then
                                result = False
                            End If
                            ' State is reset only after the previous group was processed, so the
                            ' entry that triggered the flush becomes the first member of the new
                            ' group.
                            oFiles.Clear()
                            oScriptFiles.Clear()
                            sActivePlugin = ""
                            sLicenseFile = ""
                            sPathName = Path.GetDirectoryName(ze.Name)
                        End If

                        ' Ziele
                        sEntryFilename = Path.GetFileName(ze.Name)
                        ' Only the file name is kept, so all folders land in one directory and a
                        ' same-named file from a later folder replaces the earlier copy.
                        sTargetname = Path.Combine(sPath, sEntryFilename)

                        ' Zielpfad Eintrag zugefügt, Verzeichnis anlegen
                        If Not Directory.Exists(sPath) Then
                            Directory.CreateDirectory(sPath)
                        End If

                        ' Violá, Datei kopieren
                        target = New FileStream(sTargetname, FileMode.Create)
                        Try
                            Do
                                ' Copies the current entry's data. ZipInputStream.Read returns 0
                                ' once that entry is exhausted.
                                lRead = zippedfile.Read(oBuffer, 0, oBuffer.Length)
                                target.Write(oBuffer, 0, lRead)
                            Loop While lRead > 0
                        Finally
                            target.Close()
                            target.Dispose()
                            target = Nothing
                        End Try

                        ' A DLL named after its folder is the plugin itself. A license file named
                        ' after the folder, or named licenses.abxl or licenses.xml, becomes the
                        ' group's license. Neither goes into the depending-files list. Comparison
                        ' ignores case, e.g. Foo/FOO.DLL matches folder Foo.
                        If sEntryFilename.ToLower = sPathName.ToLower & ".dll" Then
                            sActivePlugin = sTargetname
                        ElseIf sEntryFilename.ToLower = sPathName.ToLower & ".abxl" Or sEntryFilename.ToLower = "licenses.abxl" Or sEntryFilename.ToLower = "licenses.xml" Then
                            ' Achtung..in den nächsten Versionen wurde die .abxl auf "licenses.abxl" oder "licenses.xml" geändert.
                            sLicenseFile = sTargetname
                        Else
                            ' .sql files are both executed later and registered as depending
                            ' files. Every other file is only registered.
                            If Path.GetExtension(sTargetname).ToLower = ".sql" Then
                                oScriptFiles.Add(sTargetname)
                            End If
                            oFiles.Add(sTargetname)
                        End If
                    End If

                    ze = zippedfile.GetNextEntry()
                Loop
                ' Plugin installieren
                If Not mProceedPlugin(sPathName, sActivePlugin, sLicenseFile, oFiles, oScriptFiles) Then
                    result = False
                End If
            Finally
                ' Closes the archive stream even when extraction throws, and the exception still
                ' propagates to the caller.
                zippedfile.Close()
            End Try
        Else
            ' Kein Modul, kein erweiterbares nichts
            result = False
        End If
        Return result
    End Function

    Private Function mProceedPlugin(ByVal sZipDir As String, _
                ByVal sActivePlugin As String, _
                ByVal sLicenseFile As String, _
                ByVal oFiles As List(Of String), _
                ByVal oScriptFiles As List(Of String)) As Boolean

        ' Without a plugin DLL, only a group at the archive root carrying licenses.abxl or
        ' licenses.xml does anything. Other groups without a DLL are ignored and count as success.
        Dim lReturn As Boolean = True
        If sActivePlugin <> "" Then
            Dim oRegister As New PluginRegistrator
            ' Registration must succeed before the license and scripts are applied. If it fails,
            ' neither is attempted and the group reports False.
            If oRegister.RegisterPlugin(sActivePlugin, oFiles).Successful Then

                ' .abxl einspielen
                If sLicenseFile <> "" Then
                    If Not clsInstallLicense.GetInstance.InstallLicense(sLicenseFile) Then
                        lReturn = False
                    End If
                End If

                For Each sFile As String In oScriptFiles
                    ' Scripts whose file name begins with ol_, in any case, go to oOLData and are
                    ' skipped when that is not set. All others run against oAppData. Scripts run
                    ' in archive order, and a failing one does not stop the rest.
                    If Path.GetFileName(sFile).ToLower.StartsWith("ol_") Then
                        If Not goData.oOLData Is Nothing Then
                            If Not goData.oOLData.bExecSQLScript(Path.GetFileName(sFile), Path.GetDirectoryName(sFile)) Then
                                lReturn = False
                            End If
                        End If
                    Else
                        If Not goData.oAppData.bExecSQLScript(Path.GetFileName(sFile), Path.GetDirectoryName(sFile)) Then
                            lReturn = False
                        End If
                    End If
                Next
            Else
                lReturn = False
            End If
        ElseIf sZipDir = "" And (Path.GetFileName(sLicenseFile).ToLower = "licenses.abxl" Or Path.GetFileName(sLicenseFile).ToLower = "licenses.xml") Then
            If Not clsInstallLicense.GetInstance.InstallLicense(sLicenseFile) Then
                lReturn = False
            End If
        End If
        Return lReturn
    End Function

End Class
