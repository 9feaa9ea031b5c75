Imports bravovel.globals.shared.Database
Imports bravovel.globals.shared.Misc
Imports renralin.framework

''' <summary>
''' Both Translate overloads leave their input as it is. The string version hands back the same
''' value and the form version changes nothing, so the captions keep their text.
''' </summary>
Friend Module AbkapselungExtensions
    '*************************************************************************************************************
    '** Übersetzung eines Wertes
    '*************************************************************************************************************
    '
    ''' <summary>
    ''' Übersetzt einen Wert in die gesetzte Sprache
    ''' </summary>
    ''' <param name="value"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()>
    Public Function Translate(value As String) As String
        ' The value comes back exactly as given, including Nothing.
        Return value
    End Function
    '*************************************************************************************************************
    '** Übersetzung eines Formulares
    '*************************************************************************************************************
    '
    ''' <summary>
    ''' Übersetzt die Captions von Form und allen Unter-Controls
    ''' </summary>
    ''' <param name="value"></param>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()>
    Public Sub Translate(value As Form)
    End Sub

    ' Inside a form, Translate(text) and Translate(form) bind to the form as the receiver.
    <System.Runtime.CompilerServices.Extension()>
    Public Function Translate(oForm As Form, value As String) As String
        Return Translate(value)
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Sub Translate(oForm As Form, value As Form)
        Translate(value)
    End Sub

    '************************************************************************************************************* 
End Module
