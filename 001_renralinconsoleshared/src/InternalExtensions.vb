' Extension helpers for strings and sequences: a numeric check, bulk replacement, multi-pattern
' search, and trimming items or characters from the end.
Imports System.Runtime.CompilerServices


Friend Module InternalExtensions

    <Extension>
    Public Function IsNumber(value As Object) As Boolean
        ' A null value gives a null string, which TryParse rejects, so the result is False.
        Return Double.TryParse(value?.ToString(), New Double)
    End Function


    <Extension()>
    Public Function ReplaceAll(value As String, toReplace As IEnumerable(Of String), replaceWith As String) As String
        Dim result = value
        For Each r In toReplace
            ' Replacements run in sequence order, so a later pattern also matches text produced by
            ' an earlier replacement.
            result = result.Replace(r, replaceWith)
        Next
        Return result
    End Function

    <Extension()>
    Public Function ContainsAny(value As String, ParamArray toFind() As String) As Boolean
        Return toFind.Any(Function(s) value.Contains(s))
    End Function

    <Extension()>
    Public Function SkipLast(Of T)(value As IEnumerable(Of T), number As Integer) As IEnumerable(Of T)
        ' Reverses twice, so the whole sequence is buffered; a number of zero or less returns
        ' every item.
        Return value.Reverse().Skip(number).Reverse()
    End Function

    <Extension()>
    Public Function SkipLast(value As String, number As Integer) As String
        If String.IsNullOrEmpty(value) OrElse number >= value.Length Then
            Return String.Empty
        End If
        Return value.Substring(0, value.Length - number)
    End Function

    <Extension()>
    Public Function IndexOfAny(value As String, searchedValues As IEnumerable(Of String)) As Integer
        ' Both misses (-1) and matches at position 0 are dropped, so a string that starts with a
        ' search value does not count it.
        Dim without0 = (From search As String In searchedValues
                        Select search, index = value.IndexOf(search)).Where(Function(a) a.index > 0).Select(Function(a) a.index).ToArray()

        ' For example, "a-b_c" with {"_", "-"} gives indexes 3 and 1, so the result is 1; if
        ' nothing matches after position 0, First throws.
        Return without0.OrderBy(Function(v) v).First()
    End Function
End Module
