' Names one container a menu item asks to join and its Priority; AdminMenuCreator puts the item
' into the matching container with the lowest Priority.
Namespace AdminMenu
    Public Class AdminMenuRegister
        Implements IAdminMenuRegister

        Sub New(ByVal containerName As String, ByVal priority As Short)
            Me.ContainerName = containerName
            Me.Priority = priority
        End Sub

        Public Property ContainerName As String Implements IAdminMenuRegister.ContainerName

        Public Property Priority As Short Implements IAdminMenuRegister.Priority

    End Class
End Namespace
