' Defines a creator whose Create call returns a sequence of explorer-bar items.
Namespace AdminMenu

Public Interface IAdminMenuCreator

    Function Create() As IEnumerable(Of IAdminExplorerBarItem)

End Interface

End Namespace
