Imports System.IO
Imports System.Windows.Forms
Imports ICSharpCode.SharpZipLib.Zip
Imports renralin.console.shared
Imports renralin.framework
Imports Xunit

Namespace ConsoleShared

    ''' <summary>Licences and plugin packages installed into the console database.</summary>
    Public Class InstallTests
        ''' <summary>
        ''' Licence template; {0} takes the client count, so two licence files differ only in that
        ''' number.
        ''' </summary>
        Private Const msLicense As String = "<license><module>renralin.plugins.console.TestPlugin</module><clients>{0}</clients></license>"

        Public Sub New()
            Prepare()
        End Sub

        <Fact>
        Public Sub License_InstalledOnce_AndNotReplacedByAnInvalidOne()
            Dim sFile As String = Path.GetTempFileName()
            File.WriteAllText(sFile, String.Format(msLicense, 3))
            ' The first install stores the 3-client licence in APP_Licenses.
            Assert.True(clsInstallLicense.GetInstance().InstallLicense(sFile))
            Assert.Contains("<clients>3</clients>", CStr(goData.oAppData.oLookup("License", "APP_Licenses", "Plugin = 'renralin.plugins.console.TestPlugin'")))

            File.WriteAllText(sFile, String.Format(msLicense, 9))
            ' The array overload reports success for the 9-client file, yet the stored text still
            ' says 3, so this licence did not replace the existing one.
            Assert.True(clsInstallLicense.GetInstance().InstallLicense({sFile}))
            Assert.Contains("<clients>3</clients>", CStr(goData.oAppData.oLookup("License", "APP_Licenses", "Plugin = 'renralin.plugins.console.TestPlugin'")))
            ' A file that does not exist makes the install return False.
            Assert.False(clsInstallLicense.GetInstance().InstallLicense(sFile & ".fehlt"))
            File.Delete(sFile)
        End Sub

        <Fact>
        Public Sub Package_InstallsPluginLicenceAndScripts()
            ' The "N" format gives the GUID as 32 hex digits without hyphens, so every run gets
            ' its own package name.
            Dim sPackage As String = Path.Combine(Path.GetTempPath(), "p001_" & Guid.NewGuid.ToString("N") & ".zip")
            Dim sDir As String = "renralin.plugins.console.TestPlugin/"
            Using oZip As New ZipOutputStream(File.Create(sPackage))
                ' All three entries sit in one folder named like the plugin. The SQL file holds
                ' two batches split by a GO line, and the later ID lookup of 1 shows that both
                ' batches ran.
                For Each oEntry In {New With {.Name = "renralin.plugins.console.TestPlugin.dll", .Data = File.ReadAllBytes(PluginServicesTests.TestPluginFile)},
                                    New With {.Name = "licenses.xml", .Data = Text.Encoding.UTF8.GetBytes(String.Format(msLicense, 1))},
                                    New With {.Name = "Tabellen.sql", .Data = Text.Encoding.UTF8.GetBytes("CREATE TABLE TST_Paket (ID int NOT NULL)" & vbLf & "GO" & vbLf & "INSERT INTO TST_Paket (ID) VALUES (1)")}}
                    oZip.PutNextEntry(New ZipEntry(sDir & oEntry.Name))
                    oZip.Write(oEntry.Data, 0, oEntry.Data.Length)
                Next
            End Using
            ' The table is dropped before the install, so a leftover from an earlier run cannot
            ' make the package's CREATE TABLE fail.
            goData.oAppData.bExecSQL("DROP TABLE IF EXISTS TST_Paket")
            Try
                Assert.True(clsInstallPackage.GetInstance().InstallPackage(sPackage))

                Assert.Equal("renralin.plugins.console.TestPlugin", goData.oAppData.oLookup("PluginName", "APP_Plugins", "AssemblyFileName = 'renralin.plugins.console.TestPlugin.dll'"))
                ' Exactly two SYS_Files rows are expected after the package install.
                Assert.Equal(2, goData.oAppData.oExecScalar("SELECT COUNT(*) FROM SYS_Files", 0))
                Assert.NotNull(goData.oAppData.oLookup("License", "APP_Licenses", "Plugin = 'renralin.plugins.console.TestPlugin'"))
                Assert.Equal(1, goData.oAppData.oExecScalar("SELECT ID FROM TST_Paket", 0))
            Finally
                goData.oAppData.bExecSQL("DROP TABLE IF EXISTS TST_Paket")
                File.Delete(sPackage)
                ' Install_* folders under the startup path are removed after the test.
                For Each sInstall In Directory.GetDirectories(Application.StartupPath, "Install_*")
                    Directory.Delete(sInstall, True)
                Next
            End Try
        End Sub

    End Class

End Namespace
