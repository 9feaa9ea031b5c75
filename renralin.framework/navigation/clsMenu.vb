Imports bravovel.globals.[shared].Misc

Namespace navigation

    ''' <summary>
    ''' A menu tree: sections, each with its menu items, which hold their sub items by path.
    ''' </summary>
    Public Class clsMenu

        Public ReadOnly Property Sections As New List(Of clsMenuSection)

        ''' <summary>
        ''' Adds the menu items of APP_Menu that the filter (an SQL condition) selects, in the order
        ''' of their priority.
        ''' </summary>
        Public Sub Load(sFilter As String)
            Dim sSQL As String = "SELECT * FROM APP_Menu" & If(String.IsNullOrWhiteSpace(sFilter), "", " WHERE " & sFilter) & " ORDER BY Priority, MenuID"
            Dim oTable As DataTable = mdlGlobalFramework.goData.oAppData.oGetQueryData(sSQL)

            If oTable Is Nothing Then Return
            For Each oRow As DataRow In oTable.Rows
                Dim oItem As clsMenuItem = AddMenuItemByPath(oRow("SectionKey").ToString(), oRow("SectionText").ToString(), oRow("Path").ToString())
                If oRow("MenuKey").ToString() <> "" Then oItem.Key = oRow("MenuKey").ToString()
                oItem.Image = oRow("Image").ToString()
                mSetupMenuItem(oItem, oRow)
            Next
        End Sub

        ''' <summary>
        ''' Returns the menu item at the path (parts separated by "\") in the section, and adds the
        ''' section and the items along the path that are missing.
        ''' </summary>
        Public Function AddMenuItemByPath(sSectionKey As String, sSectionText As String, sPath As String) As clsMenuItem
            Dim oSection As clsMenuSection = Sections.FirstOrDefault(Function(s) s.Key = sSectionKey)
            If oSection Is Nothing Then
                oSection = New clsMenuSection With {.Key = sSectionKey, .Text = If(sSectionText = "", sSectionKey, sSectionText)}
                Sections.Add(oSection)
            End If

            Dim oItems As List(Of clsMenuItem) = oSection.MenuItems
            Dim oItem As clsMenuItem = Nothing
            Dim sItemPath As String = ""
            For Each sPart As String In sPath.Split({"\"c}, StringSplitOptions.RemoveEmptyEntries)
                sItemPath = If(sItemPath = "", sPart, sItemPath & "\" & sPart)
                oItem = oItems.FirstOrDefault(Function(i) i.Path = sItemPath)
                If oItem Is Nothing Then
                    oItem = New clsMenuItem With {.Key = sPart, .Text = sPart, .Path = sItemPath, .Section = oSection}
                    oItems.Add(oItem)
                End If
                oItems = oItem.MenuItems
            Next
            Return oItem
        End Function

        ''' <summary>
        ''' Sets up a menu item loaded from a row of APP_Menu: its text and its command.
        ''' </summary>
        Protected Overridable Sub mSetupMenuItem(MenuItem As clsMenuItem, Row As DataRow)
            MenuItem.Text = CStr(GlobalMisc.Nz(Row("MenuText"), MenuItem.Key))
            If Row("Command").ToString() <> "" OrElse Row("Form").ToString() <> "" Then
                MenuItem.Command = New clsMenuCommand("Command:=" & Row("Command").ToString() & ";Form:=" & Row("Form").ToString() & ";")
            End If
        End Sub

    End Class

    Public Class clsMenuSection
        Public Property Key As String
        Public Property Text As String
        Public ReadOnly Property MenuItems As New List(Of clsMenuItem)
    End Class

    Public Class clsMenuItem
        Public Property Key As String
        Public Property Text As String
        ''' <summary>The name of the item's image.</summary>
        Public Property Image As String = ""
        ''' <summary>The item's path in its section, parts separated by "\".</summary>
        Public Property Path As String
        Public Property Command As clsMenuCommand
        Public Property Section As clsMenuSection
        Public ReadOnly Property MenuItems As New List(Of clsMenuItem)
    End Class

    ''' <summary>
    ''' The command of a menu item, from a parameter string "Command:=...;Form:=...;".
    ''' </summary>
    Public Class clsMenuCommand
        Public ReadOnly Property CommandKey As String
        Public ReadOnly Property FormKey As String

        Public Sub New(paramStr As String)
            CommandKey = GlobalMisc.gsParamStr("Command", paramStr, ":=", ";"c, "")
            FormKey = GlobalMisc.gsParamStr("Form", paramStr, ":=", ";"c, "")
        End Sub

        ''' <summary>
        ''' Runs the command. The framework knows no plugins or forms: the console's command class
        ''' overrides this to open them.
        ''' </summary>
        Public Overridable Sub Execute()
        End Sub
    End Class

End Namespace
