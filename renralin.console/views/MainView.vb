Imports Infragistics.Win.UltraWinTree
Imports renralin.console.plugins.interface
Imports renralin.console.shared
Imports renralin.console.shared.Extensions
Imports renralin.framework
Imports renralin.framework.navigation

Namespace views

    ''' <summary>
    ''' The console's main window: the plugin menu by section (frmPluginMenu's tree), the user's
    ''' favourites and most used entries, and the plugins' forms as tabs.
    ''' </summary>
    Public Class MainView
        Inherits Form
        Implements IMainView

        Private ReadOnly moMainColor As Color = Color.FromArgb(255, 103, 62, 23)
        Private ReadOnly moAkzentColor As Color = Color.FromArgb(255, 34, 170, 225)
        Private ReadOnly tabSections As New TabControl With {.Dock = DockStyle.Fill}
        Private ReadOnly lstFavoriten As New ListBox With {.Dock = DockStyle.Bottom, .Height = 140, .BackColor = Color.White, .DisplayMember = "Value", .ValueMember = "Key"}
        Private ReadOnly tabForms As New TabControl With {.Dock = DockStyle.Fill, .TabStop = False}
        Private ReadOnly mnuTab As New ContextMenuStrip
        ''' <summary>Checks for updates registered meanwhile and refreshes the favourites.</summary>
        Private ReadOnly tmrRefresh As New Timer With {.Interval = 10000}

        Public Sub New()
            Name = "MainView"
            Text = "app.box - " & goSettings.gsConfigName
            Size = New Size(1200, 800)
            Dim pnlNavigation As New Panel With {.Dock = DockStyle.Left, .Width = 280, .BackColor = moMainColor}
            pnlNavigation.Controls.Add(tabSections)
            pnlNavigation.Controls.Add(New Label With {.Dock = DockStyle.Bottom, .Text = "Favoriten", .ForeColor = Color.White, .BackColor = moAkzentColor})
            pnlNavigation.Controls.Add(lstFavoriten)
            Controls.Add(tabForms)
            Controls.Add(New Splitter With {.Dock = DockStyle.Left})
            Controls.Add(pnlNavigation)
            AddHandler lstFavoriten.DoubleClick, Sub() RunMenuItem(oFindMenuItem(CStr(lstFavoriten.SelectedValue)))
            ' A tab closes by the middle button or by "Schließen" of its right-click menu.
            mnuTab.Items.Add("Schließen", Nothing, Sub() CloseTab(tabForms.SelectedTab))
            AddHandler tabForms.MouseUp, AddressOf tabForms_MouseUp
            AddHandler Application.Idle, AddressOf CloseFinishedForms
            AddHandler tmrRefresh.Tick, AddressOf tmrRefresh_Tick
            tmrRefresh.Start()
        End Sub

        Private Sub tabForms_MouseUp(sender As Object, e As MouseEventArgs)
            Dim oPage As TabPage = tabForms.TabPages.Cast(Of TabPage).Where(Function(p, i) tabForms.GetTabRect(i).Contains(e.Location)).FirstOrDefault()
            If oPage Is Nothing Then Return
            If e.Button = MouseButtons.Middle Then
                CloseTab(oPage)
            ElseIf e.Button = MouseButtons.Right Then
                tabForms.SelectedTab = oPage
                mnuTab.Show(tabForms, e.Location)
            End If
        End Sub

        Private Sub CloseTab(oPage As TabPage)
            For Each oForm As Form In If(oPage?.Controls.OfType(Of Form).ToArray(), {})
                oForm.Close()
            Next
        End Sub

        ''' <summary>
        ''' A form in a tab that sets its DialogResult closes, as a dialog would; when its closing is
        ''' cancelled, it stays open with its DialogResult reset.
        ''' </summary>
        Private Sub CloseFinishedForms(sender As Object, e As EventArgs)
            For Each oForm As Form In Forms.Where(Function(f) f.DialogResult <> DialogResult.None).ToArray()
                oForm.Close()
                If Forms.Contains(oForm) Then oForm.DialogResult = DialogResult.None
            Next
        End Sub

        Private Sub tmrRefresh_Tick(sender As Object, e As EventArgs)
            ' Stopped while the update notice is shown, so that it is shown once.
            tmrRefresh.Stop()
            Try
                Call New PluginUpdateTimeManager().CheckUpdateState()
                ResetPluginFavoritsVisibility()
            Finally
                If Not IsDisposed Then tmrRefresh.Start()
            End Try
        End Sub

        ''' <summary>
        ''' Fills the menu from the loaded plugins: one tab of frmPluginMenu's tree a section.
        ''' </summary>
        Public Sub LoadMenu()
            goMenu = New clsNavigationMenu()
            For Each oPlugin As clsAvailablePlugin In clsPluginServices.GetInstance()
                goMenu.LoadFromPlugin(oPlugin)
            Next
            For Each oSection As clsMenuSection In goMenu.Sections
                Dim oPluginMenu As New frmPluginMenu(True)
                Dim oPage As New TabPage(oSection.Text) With {.Name = oSection.Key}
                AddMenuNodes(oPluginMenu.TreeView.Nodes, oSection.MenuItems)
                oPluginMenu.Panel.Dock = DockStyle.Fill
                oPage.Controls.Add(oPluginMenu.Panel)
                tabSections.TabPages.Add(oPage)
                AddHandler oPluginMenu.TreeViewDoubleClick, Sub(sender, e) RunMenuItem(TryCast(CType(sender, UltraTree).SelectedNode?.Tag, clsMenuItem))
            Next
            ResetPluginFavoritsVisibility()
        End Sub

        Private Sub AddMenuNodes(oNodes As TreeNodesCollection, oItems As IEnumerable(Of clsMenuItem))
            For Each oItem As clsMenuItem In oItems
                Dim oNode As UltraTreeNode = oNodes.Add(oItem.Path, oItem.Text)
                oNode.Tag = oItem
                AddMenuNodes(oNode.Nodes, oItem.MenuItems)
            Next
        End Sub

        Private Function oFindMenuItem(sKey As String) As clsMenuItem
            Dim oItems = goMenu.Sections.SelectMany(Function(s) s.MenuItems)
            Do While oItems.Any()
                Dim oItem As clsMenuItem = oItems.FirstOrDefault(Function(i) i.Section.Key & "\" & i.Path = sKey)
                If oItem IsNot Nothing Then Return oItem
                oItems = oItems.SelectMany(Function(i) i.MenuItems).ToArray()
            Loop
            Return Nothing
        End Function

        ''' <summary>
        ''' Runs a menu entry's command (its plugin's form or command) and counts it for the favourites
        ''' when it ran: its form opened, or a command of a plugin that needs no licence or has a valid one.
        ''' </summary>
        Public Sub RunMenuItem(oItem As clsMenuItem)
            Dim oCommand As clsNavigationCommand = TryCast(oItem?.Command, clsNavigationCommand)
            If oCommand Is Nothing Then Return
            Dim oPlugin As clsAvailablePlugin = oCommand.Plugin
            If goCreateForm(oPlugin, oCommand.CommandKey, oCommand.FormKey) Is Nothing AndAlso
               (oCommand.FormKey <> "" OrElse oPlugin Is Nothing OrElse Not gbCheckLicense(oPlugin)) Then Return
            PluginFavoritsProvider.AddFavoritEntry(oCommand.Plugin.Name, oItem.Section.Key & "\" & oItem.Path, oCommand.FormKey, oItem.Text, Nothing)
        End Sub

        ''' <summary>
        ''' Shows the signed-in user's favourites (APP_Favorites, added by frmPluginMenu's right click) by
        ''' rank, then the most used entries; the list is hidden while there are none.
        ''' </summary>
        Public Sub ResetPluginFavoritsVisibility()
            Dim oParams As New Dictionary(Of String, Object) From {{"@UserID", goUserData.UserID}}
            Dim oEntries As New List(Of KeyValuePair(Of String, String))
            Using oTable As DataTable = goData.oAppData.GetQueryData("SELECT SectionKey, Path FROM APP_Favorites WHERE UserID = @UserID ORDER BY Rang", oParams)
                For Each oRow As DataRow In oTable.Rows
                    Dim sKey As String = oRow("SectionKey") & "\" & oRow("Path")
                    Dim oItem As clsMenuItem = oFindMenuItem(sKey)
                    If oItem IsNot Nothing Then oEntries.Add(New KeyValuePair(Of String, String)(sKey, oItem.Text))
                Next
            End Using
            Using oTable As DataTable = goData.oAppData.GetQueryData("SELECT MenuKey, MAX(MenuCaption) AS MenuCaption FROM SYS_FavoritesPlugins WHERE UserID = @UserID " &
                                                                     "GROUP BY MenuKey ORDER BY COUNT(*) DESC", oParams)
                oEntries.AddRange(oTable.Rows.Cast(Of DataRow).Take(10).Select(Function(r) New KeyValuePair(Of String, String)(CStr(r("MenuKey")), CStr(r("MenuCaption")))).
                                  Where(Function(p) Not oEntries.Any(Function(o) o.Key = p.Key)).ToList())
            End Using
            ' Set only when changed, so that the refresh keeps the selection.
            Dim oShown = TryCast(lstFavoriten.DataSource, List(Of KeyValuePair(Of String, String)))
            If oShown IsNot Nothing AndAlso oShown.SequenceEqual(oEntries) Then Return
            lstFavoriten.DataSource = oEntries
            lstFavoriten.Visible = oEntries.Count > 0
        End Sub

        ''' <summary>
        ''' Shows a plugin's form as a tab of the window; closing it releases it.
        ''' </summary>
        Public Sub AddForm(oForm As Form) Implements IMainView.AddForm
            Dim oPage As New TabPage(oForm.Text)
            oForm.TopLevel = False
            oForm.FormBorderStyle = FormBorderStyle.None
            oForm.Dock = DockStyle.Fill
            oPage.Controls.Add(oForm)
            tabForms.TabPages.Add(oPage)
            AddHandler oForm.TextChanged, Sub() oPage.Text = oForm.Text
            AddHandler oForm.FormClosed, Sub()
                                             tabForms.TabPages.Remove(oPage)
                                             gReleaseForm(oForm)
                                         End Sub
            tabForms.SelectedTab = oPage
            oForm.Show()
        End Sub

        Public Sub FocusSingleForm(oForm As Form) Implements IMainView.FocusSingleForm
            If oForm?.Parent IsNot Nothing AndAlso tabForms.TabPages.Contains(oForm.Parent) Then tabForms.SelectedTab = CType(oForm.Parent, TabPage)
        End Sub

        ''' <summary>The forms shown in the window, the selected one first.</summary>
        Public ReadOnly Property Forms As IEnumerable(Of Form)
            Get
                Return tabForms.TabPages.Cast(Of TabPage).OrderBy(Function(p) p IsNot tabForms.SelectedTab).SelectMany(Function(p) p.Controls.OfType(Of Form))
            End Get
        End Property

        Public Function GetSectionLogo() As Image
            Return Nothing
        End Function

        Public Function GetSectionImage() As Image
            Return Nothing
        End Function

        Public Function GetSectionIcon() As Icon
            Return Icon
        End Function

        Public Function GetMainColor() As Color
            Return moMainColor
        End Function

        Public Function GetAkzentColor() As Color
            Return moAkzentColor
        End Function

        ''' <summary>
        ''' Tells the plugins that the console closes, releases the forms and signs the user out.
        ''' </summary>
        Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
            MyBase.OnFormClosing(e)
            If e.Cancel Then Return
            For Each oPlugin As clsAvailablePlugin In clsPluginServices.GetInstance().ToArray()
                oPlugin.Plugin?.goMessage(Nothing, gsIMsgFrameworkClosing, Nothing, False)
            Next
            For Each oForm As Form In Forms.ToArray()
                oForm.Close()
            Next
            Call New LoginHandler().Logout()
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then
                tmrRefresh.Dispose()
                RemoveHandler Application.Idle, AddressOf CloseFinishedForms
            End If
            MyBase.Dispose(disposing)
        End Sub

    End Class

End Namespace
