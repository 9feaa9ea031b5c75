''' <summary>
''' A browser form that shows either a start page with the address panel hidden or a normal page
''' with an editable address box. Every navigation first pings the target host, and an unreachable
''' host cancels it and swaps the browser for a warning label. On a start page, navigations after
''' the first load open a new non-start form instead. The window title follows the page title, or a
''' translated fixed caption while the address panel is hidden.
''' </summary>
Public Class frmBrowser
    Private mbIsStartPage As Boolean
    Private mbInitialLoading As Boolean

    Public Sub New(ByVal IsStartPage As Boolean, ByVal Url As String)
        MyBase.New()
        InitializeComponent()

        mbIsStartPage = IsStartPage
        pnlUrl.Visible = Not mbIsStartPage
        ' The flag is raised only around this Navigate call; the Navigating handler checks it so
        ' that the initial URL loads here instead of spawning another window.
        mbInitialLoading = True
        WebBrowser.Navigate(Url)
        mbInitialLoading = False
        Me.Translate
    End Sub

    Private Sub frmBrowser_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

    Public ReadOnly Property IsStartPage() As Boolean
        Get
            IsStartPage = mbIsStartPage
        End Get
    End Property

    Public ReadOnly Property Url() As String
        Get
            Url = WebBrowser.Url.ToString()
        End Get
    End Property

    Public Property UrlVisible() As Boolean
        Get
            UrlVisible = pnlUrl.Visible
        End Get
        Set(ByVal Value As Boolean)
            pnlUrl.Visible = Value
        End Set
    End Property

    Private Sub WebBrowser_DocumentCompleted(ByVal sender As System.Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles WebBrowser.DocumentCompleted
        ' Titles depend on the panel's current visibility, which UrlVisible can change after
        ' construction, not on mbIsStartPage.
        If pnlUrl.Visible Then
            Me.Text = WebBrowser.DocumentTitle()
            uceUrl.Text = e.Url.ToString()
        Else
            Me.Text = "Startseite".Translate()
        End If
    End Sub

    Private Sub WebBrowser_DocumentTitleChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WebBrowser.DocumentTitleChanged
        If pnlUrl.Visible Then
            Me.Text = WebBrowser.DocumentTitle
        Else
            Me.Text = "Startseite".Translate()
        End If
    End Sub

    Private Sub WebBrowser_Navigating(ByVal sender As System.Object, ByVal e As System.Windows.Forms.WebBrowserNavigatingEventArgs) Handles WebBrowser.Navigating
        Dim Ergebnis As Boolean

        'check that the host answers
        Ergebnis = True
        Try
            ' A ping without answer, or any exception from it, marks the host unreachable. The
            ' ping runs on the UI thread and waits at most 1000 ms per navigation.
            Ergebnis = My.Computer.Network.Ping(e.Url.DnsSafeHost, 1000)

        Catch ex As Exception
            Ergebnis = False
        End Try

        If Ergebnis = True Then
            'show webbrowser content
            'new website within browser -> call new winow
            If mbIsStartPage And Not pnlUrl.Visible And Not mbInitialLoading Then
                Dim frm As frmBrowser
                frm = New frmBrowser(False, e.Url.ToString())
                frm.Show()
                e.Cancel = True
            End If
            WebBrowser.Visible = True
            lblWarning.Visible = False
        Else
            'hide webbrowser content
            e.Cancel = True
            WebBrowser.Visible = False
            lblWarning.Visible = True
        End If
    End Sub

    Private Sub uceUrl_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles uceUrl.KeyPress
        Dim bFound As Boolean = False

        ' Only the Enter key commits the typed address.
        If e.KeyChar = vbCr Then
            For Each item As Infragistics.Win.ValueListItem In uceUrl.Items
                ' A case-insensitive match keeps the history list free of duplicates that differ
                ' only in letter case.
                If LCase(item.DataValue) = LCase(uceUrl.Text) Then
                    bFound = True
                    Exit For
                End If
            Next item

            If Not bFound Then
                uceUrl.Items.Add(uceUrl.Text)
            End If
            WebBrowser.Navigate(uceUrl.Text)
        End If
    End Sub
End Class
