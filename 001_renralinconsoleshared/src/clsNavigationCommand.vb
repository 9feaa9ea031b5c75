Imports renralin.framework.navigation
Imports renralin.console.plugins

'--------------------------------------------
'* Klasse zur Verwaltung von Menübefehlen *
'--------------------------------------------

Public Class clsNavigationCommand : Inherits clsMenuCommand

#Region " Instanzvariablen "

    ''' <summary>
    ''' The plugin this command is dispatched to; it stays Nothing when the one-argument constructor
    ''' is used.
    ''' </summary>
    Private moPlugin As plugins.interface.clsAvailablePlugin

#End Region

#Region " Constructor "

    Public Sub New(ByVal Parameter As String)
        MyBase.New(Parameter)

        moPlugin = Nothing
    End Sub

    Public Sub New(ByVal Parameter As String, _
                    ByVal Plugin As plugins.interface.clsAvailablePlugin)
        MyBase.new(Parameter)

        moPlugin = Plugin
    End Sub

#End Region

#Region " Public Properties "

    Public ReadOnly Property Plugin As plugins.interface.clsAvailablePlugin
        Get
            Plugin = moPlugin
        End Get
    End Property

#End Region

#Region " New Implementation "

    Public Overrides Sub Execute()
        ' Passes the stored plugin, plus CommandKey and FormKey inherited from clsMenuCommand, to
        ' mdlGlobalConsole.gDoCommand; a command built with the one-argument constructor passes
        ' Nothing as the plugin.
        Call mdlGlobalConsole.gDoCommand(moPlugin, CommandKey, FormKey)
    End Sub

#End Region


End Class
