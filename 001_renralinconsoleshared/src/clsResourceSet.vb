' Exposes the protected Table hashtable of a ResourceSet through oGetResourceTable.
Imports System.Resources

Public Class clsResourceSet
    Inherits ResourceSet

    Sub New()
        MyBase.New()
    End Sub

    Public Function oGetResourceTable() As Hashtable
        Return Me.Table
    End Function

End Class
