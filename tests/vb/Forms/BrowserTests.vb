Imports System.IO
Imports System.Windows.Forms
Imports Infragistics.Win.UltraWinEditors
Imports renralin.console.shared
Imports Xunit

Namespace Forms

    ''' <summary>
    ''' Drives frmBrowser in both of its modes against pages that TestPages serves on a loopback
    ''' port, so every address in the test must name the same port that is passed to TestPages.
    ''' </summary>
    Public Class BrowserTests
        Inherits FormsTest

        ''' <summary>
        ''' The start page loads its page without an address bar; a browser window loads an
        ''' address typed with Enter and keeps it in its list once.
        ''' </summary>
        <Fact>
        Public Sub Browser_LoadsTheStartPageAndATypedAddress()
            Using oPages As New TestPages(18731)
                Dim oStart As New frmBrowser(True, "http://127.0.0.1:18731/start")
                Show(oStart)
                ' Loading runs asynchronously, so the test pumps messages until the server has
                ' logged the path before it checks the address bar and the caption.
                Assert.True(bWaitFor(Function() oPages.Requests.Contains("/start")))
                Assert.False(oStart.UrlVisible)
                Assert.Equal("Startseite", oStart.Text)

                Dim oWindow As New frmBrowser(False, "about:blank")
                Show(oWindow)
                Assert.True(oWindow.UrlVisible)
                Dim oUrl = oFind(Of UltraComboEditor)(oWindow, "uceUrl")
                For i = 1 To 2
                    oUrl.Text = "http://127.0.0.1:18731/seite"
                    ' OnKeyPress is protected, so it is called through reflection; ChrW(13) is the
                    ' Enter key, which submits the typed address.
                    oUrl.GetType().GetMethod("OnKeyPress", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(oUrl, {New KeyPressEventArgs(ChrW(13))})
                Next
                Assert.True(bWaitFor(Function() oPages.Requests.Where(Function(s) s = "/seite").Count = 2))
                ' Both presses load the page, so the server sees it twice, yet the address list
                ' keeps a single entry.
                Assert.Equal(1, oUrl.Items.Count)
                Assert.Equal("http://127.0.0.1:18731/seite", oUrl.Text)
            End Using
        End Sub

    End Class

End Namespace
