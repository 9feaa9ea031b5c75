' Groups admin menu items under a named heading with its own Guid, which the explorer bar uses as
' its key.
Imports renralin.console.plugins.[interface]

Namespace AdminMenu
    Public Class AdminMenuContainer
        Implements IAdminMenuContainer

        Sub New(ByVal name As String)
            Me.Name = name
            ' Each instance gets a new Guid, so containers with the same name still have distinct
            ' keys.
            Identifier = Guid.NewGuid
        End Sub

        Public Property Identifier As Guid Implements IAdminMenuContainer.Identifier

        Private mMenuItems As IEnumerable(Of IAdminMenuItem)
        Public ReadOnly Property MenuItems As System.Collections.Generic.IList(Of IAdminMenuItem) Implements IAdminMenuContainer.MenuItems
            Get
                ' Created on first read; the List stored here is what the cast returns.
                If mMenuItems Is Nothing Then
                    mMenuItems = New List(Of IAdminMenuItem)
                End If
                Return CType(mMenuItems, IList(Of IAdminMenuItem))
            End Get
        End Property

        Public Property Name As String Implements IAdminMenuContainer.Name

        Public Overrides Function ToString() As String
            ' Falls back to a fixed text when Name is Nothing.
            Return String.Format("{0} - {1}", Identifier, If(Name, "Kein Name angegeben"))
        End Function
    End Class
End Namespace
