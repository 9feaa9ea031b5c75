''' <summary>
''' Holds one stored control text: form, property key, translated value, active flag.
''' </summary>
Public Class ResourceSettings
    Property Form As String
    Property PropertyName As String
    Property Value As String
    Property Aktiv As Boolean
End Class
