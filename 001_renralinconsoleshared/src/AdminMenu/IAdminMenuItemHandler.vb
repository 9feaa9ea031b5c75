' Defines a handler that exposes menu containers and items and activates a menu from an
' explorer-bar key string.
Namespace AdminMenu

Public Interface IAdminMenuItemHandler

    ReadOnly Property Container() As IList(Of IAdminMenuContainer)
    ReadOnly Property MenuItems() As IEnumerable(Of IAdminMenuItem)
    Sub ActivateMenu(ByVal explorerBarKey As String)

End Interface

End Namespace
