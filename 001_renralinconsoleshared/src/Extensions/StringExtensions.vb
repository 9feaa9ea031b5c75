' String helpers: a blank test, and a prefix that is added only when it is missing.
Namespace Extensions

  <System.Diagnostics.DebuggerStepThrough>
  Public Module StringExtensions


    <System.Runtime.CompilerServices.Extension>
    Public Function IsFilled(value As String) As Boolean
      Return Not String.IsNullOrWhiteSpace(value)
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function AddToStart(value As String, addingValue As String) As String
      ' For example "id".AddToStart("@") gives "@id", "@id" stays "@id", and a Nothing prefix adds
      ' nothing.
      Return If(addingValue Is Nothing OrElse value.StartsWith(addingValue), String.Empty, addingValue) + value
    End Function

  End Module

End Namespace
