Imports Infragistics.Win.UltraWinTree
Imports renralin.console.plugins.interface
Imports renralin.console.shared
Imports renralin.console.shared.Extensions
Imports renralin.framework
Imports renralin.framework.navigation

Namespace views

    ''' <summary>
    ''' The console's main window: the plugin menu by section (frmPluginMenu's tree), the most used
    ''' entries as favourites, and the plugins' forms as tabs.
    ''' </summary>
    Public Class MainView
        Inherits Form
        Implements IMainView

        Private ReadOnly moMainColor As Color = Color.FromArgb(255, 103, 62, 23)
        Private ReadOnly moAkzentColor As Color = Color.FromArgb(255, 34, 170, 225)
        Private ReadOnly tabSections As New TabControl With {.Dock = DockStyle.Fill}
        Private ReadOnly lstFavoriten As New ListBox With {.Dock = DockStyle.Bottom, .Height = 140, .BackColor = Color.White, .DisplayMember = "Value", .ValueMember = "Key"}
        Private ReadOnly tabForms As New TabControl With {.Dock = DockStyle.Fill, .TabStop = False}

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
        ''' Runs a menu entry's command (its plugin's form or command) and counts it for the favourites.
        ''' </summary>
        Public Sub RunMenuItem(oItem As clsMenuItem)
            Dim oCommand As clsNavigationCommand = TryCast(oItem?.Command, clsNavigationCommand)
            If oCommand Is Nothing Then Return
            oCommand.Execute()
            PluginFavoritsProvider.AddFavoritEntry(oCommand.Plugin.Name, oItem.Section.Key & "\" & oItem.Path, oCommand.FormKey, oItem.Text, Nothing)
        End Sub

        ''' <summary>
        ''' Shows the signed-in user's most used entries; the list is hidden while there are none.
        ''' </summary>
        Public Sub ResetPluginFavoritsVisibility()
            Dim oParams As New Dictionary(Of String, Object) From {{"@UserID", goUserData.UserID}}
            Using oTable As DataTable = goData.oAppData.GetQueryData("SELECT MenuKey, MAX(MenuCaption) AS MenuCaption FROM SYS_FavoritesPlugins WHERE UserID = @UserID " &
                                                                     "GROUP BY MenuKey ORDER BY COUNT(*) DESC", oParams)
                lstFavoriten.DataSource = oTable.Rows.Cast(Of DataRow).Take(10).Select(Function(r) New KeyValuePair(Of String, String)(CStr(r("MenuKey")), CStr(r("MenuCaption")))).ToList()
                lstFavoriten.Visible = oTable.Rows.Count > 0
            End Using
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
            oForm.Show()
            tabForms.SelectedTab = oPage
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

    End Class

End Namespace
