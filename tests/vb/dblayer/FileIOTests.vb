Imports System.IO
Imports System.Threading
Imports bravovel.globals.win.Misc
Imports Xunit

Namespace dblayer

    ''' <summary>
    ''' gFileOpen and gFilePrint through the shell32 stand-in (stubs/Shell32).
    ''' </summary>
    Public Class FileIOTests

        <Fact>
        Public Sub PrintHandsTheFileToTheSpoolAndOpenStartsTheOpener()
            Dim sDir As String = Path.Combine(Path.GetTempPath(), "fileio-" & Guid.NewGuid.ToString("N"))
            Directory.CreateDirectory(sDir)
            Dim sScript As String = Path.Combine(sDir, "doc.sh")
            File.WriteAllText(sScript, "echo opened > """ & sDir & "/opened.txt""" & vbLf)
            Environment.SetEnvironmentVariable("SHELLEXECUTE_SPOOL", Path.Combine(sDir, "spool"))
            Environment.SetEnvironmentVariable("SHELLEXECUTE_OPENER", "sh")
            Try
                Assert.True(gFilePrint(sScript) > 32)
                Assert.Equal(File.ReadAllText(sScript), File.ReadAllText(Path.Combine(sDir, "spool", "doc.sh")))

                Assert.True(gFileOpen(sScript, "", Nothing) > 32)
                For i As Integer = 1 To 50
                    If File.Exists(Path.Combine(sDir, "opened.txt")) Then Exit For
                    Thread.Sleep(100)
                Next
                Assert.True(File.Exists(Path.Combine(sDir, "opened.txt")))
                Assert.Equal(2, gFileOpen(Path.Combine(sDir, "missing.txt"), "", Nothing))
            Finally
                Environment.SetEnvironmentVariable("SHELLEXECUTE_SPOOL", Nothing)
                Environment.SetEnvironmentVariable("SHELLEXECUTE_OPENER", Nothing)
            End Try
        End Sub

    End Class

End Namespace
