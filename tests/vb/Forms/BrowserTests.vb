Imports System.IO
Imports System.Net
Imports System.Windows.Forms
Imports Infragistics.Win.UltraWinEditors
Imports renralin.console.shared
Imports Xunit

Namespace Forms

    Public Class BrowserTests
        Inherits FormsTest

        Private mlsRequests As New List(Of String)
        Private moListener As HttpListener

        ''' <summary>Serves one small page on a loopback port and keeps each path asked for.</summary>
        Private Sub Serve()
            moListener = New HttpListener
            moListener.Prefixes.Add("http://127.0.0.1:18731/")
            moListener.Start()
            moListener.BeginGetContext(AddressOf Answer, Nothing)
        End Sub

        Private Sub Answer(r As IAsyncResult)
            Dim oContext As HttpListenerContext
            Try
                oContext = moListener.EndGetContext(r)
            Catch ex As Exception
                Return
            End Try
            SyncLock mlsRequests
                mlsRequests.Add(oContext.Request.Url.AbsolutePath)
            End SyncLock
            Dim abPage = Text.Encoding.UTF8.GetBytes("<html><head><title>Startseite der Tests</title></head><body>Willkommen</body></html>")
            oContext.Response.OutputStream.Write(abPage, 0, abPage.Length)
            oContext.Response.Close()
            moListener.BeginGetContext(AddressOf Answer, Nothing)
        End Sub

        ''' <summary>
        ''' The start page loads its page without an address bar; a browser window loads an
        ''' address typed with Enter and keeps it in its list once.
        ''' </summary>
        <Fact>
        Public Sub Browser_LoadsTheStartPageAndATypedAddress()
            ' The browser engine stand-in, as the console's start picks it (MONO_BROWSER_ENGINE).
            Dim sEngine As String = Path.Combine(Application.StartupPath, "mono-webkit.dll")
            Dim bEngine As Boolean = Not File.Exists(sEngine)
            If bEngine Then File.Copy(Path.Combine(sRoot, "bin", "mono-webkit.dll"), sEngine)
            Environment.SetEnvironmentVariable("MONO_BROWSER_ENGINE", "webkit")
            Serve()
            Try
                Dim oStart As New frmBrowser(True, "http://127.0.0.1:18731/start")
                Show(oStart)
                Assert.True(bWaitFor(Function() mlsRequests.Contains("/start")))
                Assert.False(oStart.UrlVisible)
                Assert.Equal("Startseite", oStart.Text)

                Dim oWindow As New frmBrowser(False, "about:blank")
                Show(oWindow)
                Assert.True(oWindow.UrlVisible)
                Dim oUrl = oFind(Of UltraComboEditor)(oWindow, "uceUrl")
                For i = 1 To 2
                    oUrl.Text = "http://127.0.0.1:18731/seite"
                    oUrl.GetType().GetMethod("OnKeyPress", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(oUrl, {New KeyPressEventArgs(ChrW(13))})
                Next
                Assert.True(bWaitFor(Function() mlsRequests.Where(Function(s) s = "/seite").Count = 2))
                Assert.Equal(1, oUrl.Items.Count)
                Assert.Equal("http://127.0.0.1:18731/seite", oUrl.Text)
            Finally
                moListener.Close()
                Environment.SetEnvironmentVariable("MONO_BROWSER_ENGINE", Nothing)
                If bEngine Then File.Delete(sEngine)
            End Try
        End Sub

    End Class

End Namespace
