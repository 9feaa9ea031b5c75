' Defines a registration contract that exposes only a read-only container name.
Namespace AdminMenu

Public Interface IAdminMenuContainerRegistrator

    ReadOnly Property ContainerName() As String

End Interface

End Namespace
