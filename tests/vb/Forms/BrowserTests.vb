Imports System.Net
Imports System.Windows.Forms
Imports Infragistics.Win.UltraWinEditors
Imports renralin.console.shared
Imports Xunit

Namespace Forms

    Public Class BrowserTests
        Inherits FormsTest

        ''' <summary>
        ''' The start page opens without an address bar; a browser window takes an address typed
        ''' with Enter into its list once, on a page this test serves.
        ''' </summary>
        <Fact>
        Public Sub Browser_StartPageAndTypedAddress()
            Dim oListener As New HttpListener
            oListener.Prefixes.Add("http://127.0.0.1:18731/")
            oListener.Start()
            oListener.BeginGetContext(Sub(r)
                                          Dim oContext = oListener.EndGetContext(r)
                                          Dim abPage = Text.Encoding.UTF8.GetBytes("<html><head><title>Startseite der Tests</title></head><body>Willkommen</body></html>")
                                          oContext.Response.OutputStream.Write(abPage, 0, abPage.Length)
                                          oContext.Response.Close()
                                      End Sub, Nothing)
            Try
                Dim oStart As New frmBrowser(True, "http://127.0.0.1:18731/")
                Show(oStart)
                Assert.True(oStart.IsStartPage)
                Assert.False(oStart.UrlVisible)

                Dim oWindow As New frmBrowser(False, "about:blank")
                Show(oWindow)
                Assert.True(oWindow.UrlVisible)
                Dim oUrl = oFind(Of UltraComboEditor)(oWindow, "uceUrl")
                For i = 1 To 2
                    oUrl.Text = "http://127.0.0.1:18731/"
                    oUrl.GetType().GetMethod("OnKeyPress", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(oUrl, {New KeyPressEventArgs(ChrW(13))})
                Next
                Assert.Equal(1, oUrl.Items.Count)
            Finally
                oListener.Close()
            End Try
        End Sub

    End Class

End Namespace
