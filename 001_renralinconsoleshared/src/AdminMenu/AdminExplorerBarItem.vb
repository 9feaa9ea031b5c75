' Holds one admin explorer bar entry: a Key, a display Name and child entries that nest to form
' the tree.
Namespace AdminMenu
    Public Class AdminExplorerBarItem
        Implements IAdminExplorerBarItem

        Public Property Key As String Implements IAdminExplorerBarItem.Key

        Public Sub New()
        End Sub

        Public Property Name As String Implements IAdminExplorerBarItem.Name

        Private mSubItems As IList(Of IAdminExplorerBarItem)
        Public ReadOnly Property SubItems As System.Collections.Generic.IList(Of IAdminExplorerBarItem) Implements IAdminExplorerBarItem.SubItems
            Get
                ' Created on first read, so SubItems is never Nothing and callers can Add to it
                ' directly.
                If mSubItems Is Nothing Then
                    mSubItems = New List(Of IAdminExplorerBarItem)
                End If

                Return mSubItems
            End Get
        End Property

    End Class
End Namespace
