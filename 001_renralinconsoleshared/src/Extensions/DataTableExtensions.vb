' Extension that reports whether a DataTable exists and holds at least one row.
Namespace Extensions

  <System.Diagnostics.DebuggerStepThrough>
  Public Module DataTableExtensions


    <System.Runtime.CompilerServices.Extension>
    Public Function HasValues(table As DataTable) As Boolean
      Return table IsNot Nothing AndAlso table.AsEnumerable.Any()
    End Function

  End Module

End Namespace
