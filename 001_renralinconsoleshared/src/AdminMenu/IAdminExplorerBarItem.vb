' Defines an explorer-bar node with a key, a display name and nested child nodes.
Namespace AdminMenu

Public Interface IAdminExplorerBarItem

    Property Key As String
    Property Name As String
    ReadOnly Property SubItems() As IList(Of IAdminExplorerBarItem)

End Interface

End Namespace
