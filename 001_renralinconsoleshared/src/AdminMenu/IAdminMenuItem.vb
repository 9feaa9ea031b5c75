' Defines a menu item that supplies a Windows Form, its container registrations, a name and a
' Guid.
Imports System.Windows.Forms

Namespace AdminMenu

Public Interface IAdminMenuItem

    Function ContainersToRegister() As IEnumerable(Of IAdminMenuRegister)
    Function Form() As Form
    ReadOnly Property Name As String
    ReadOnly Property Identifier As Guid

End Interface

End Namespace
