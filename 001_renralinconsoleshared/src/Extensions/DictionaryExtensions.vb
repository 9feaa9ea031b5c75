' Converts a name-to-value dictionary into an array of SqlParameter objects for a command.
Imports System.Data.SqlClient


Namespace Extensions


Public Module DictionaryExtensions
    <Runtime.CompilerServices.Extension>
    Public Function ToSQLParameter(values As IDictionary(Of String, Object)) As IEnumerable(Of SqlParameter)
        ' Key "id" becomes "@id", and a Nothing value becomes DBNull.Value.
        Return values.Select(Function(param) New SqlParameter(param.Key.AddToStart("@"), If(param.Value, DBNull.Value))).ToArray
    End Function
End Module

End Namespace
