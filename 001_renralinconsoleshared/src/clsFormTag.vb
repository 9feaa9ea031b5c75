''' <summary>
''' Zusatzdaten hinter dem Tab einer Plugin-Form.
''' </summary>
Public Class clsFormTag
    Implements renralin.console.[shared].IFormTag

    '{ PrivateData
    Private mFormKey As String
    Private mPlugin As renralin.console.plugins.[interface].clsAvailablePlugin

    Public Sub New(ByVal formKey As String, ByVal plugin As renralin.console.plugins.[interface].clsAvailablePlugin)
        Me.mFormKey = formKey
        Me.mPlugin = plugin
    End Sub

    #Region "IFormTag Members"

    ''' <summary>
    ''' Schlüssel in den Optionen, die dieses Formular beinhaltet (für die 
    ''' Suche nach gespeicherter Formulargröße, Suchfilter, ...
    ''' </summary>
    Public ReadOnly Property FormKey() As String Implements renralin.console.[shared].IFormTag.FormKey
        Get
            Return mFormKey
        End Get
    End Property

    ''' <summary>
    ''' Referenz auf das zugehörige Plugin.
    ''' </summary>
    Public ReadOnly Property Plugin() As renralin.console.plugins.[interface].clsAvailablePlugin Implements renralin.console.[shared].IFormTag.Plugin
        Get
            Return mPlugin
        End Get
    End Property

    ''' <summary>
    ''' Parameter, die beim Anzeigen des Formulars hereingekommen sind.
    ''' </summary>
    Public Property Parameter() As Object Implements IFormTag.Parameter

    ''' <summary>
    ''' Zusätzliche Daten vom Typ Object.
    ''' </summary>
    Public Property Tag() As Object Implements IFormTag.Tag

    #End Region
End Class
