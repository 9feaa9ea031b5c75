' Pairs a container name with a Short priority for registering a menu item.
Namespace AdminMenu

Public Interface IAdminMenuRegister

    Property Priority() As Short
    Property ContainerName() As String

End Interface

End Namespace
