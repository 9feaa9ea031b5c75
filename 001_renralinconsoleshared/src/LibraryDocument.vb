''' <summary>
''' Holds a document's name, path and display size. Setting size converts the string to UInt32 and
''' stores text in MB above 1,000,000, KB above 1,000, else Byte, so "1500" reads 1.50KB.
''' </summary>
Public Class LibraryDocument

    Public Property name As String
    Public Property path As String
    Public Property size As String
        Get
            Return _size
        End Get
        Set(value As String)
            Dim x = CType(value, UInt32)
            If (x > 1000000) Then
                _size = (x / 1000000).ToString("N2") + "MB"
            Else
                If (x > 1000) Then
                    _size = (x / 1000).ToString("N2") + "KB"
                Else
                    _size = x.ToString + "Byte"
                End If
            End If
        End Set
    End Property
    Private _size As String

End Class
