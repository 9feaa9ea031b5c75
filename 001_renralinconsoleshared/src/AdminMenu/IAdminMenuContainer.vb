' Defines a named container with a Guid identifier that exposes a list of admin menu items.
Namespace AdminMenu

Public Interface IAdminMenuContainer

    Property Name As String
    Property Identifier As Guid
    ReadOnly Property MenuItems As IList(Of IAdminMenuItem)

End Interface

End Namespace
