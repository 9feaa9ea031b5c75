' Registers a plugin from either a file name or a clsAvailablePlugin, together with its depending
' files, and returns a registration status.
Imports renralin.console.plugins.[interface]

Public Interface IPluginRegistrator

    Function RegisterPlugin(ByVal pluginFileName As String, ByVal dependingFiles As IEnumerable(Of String)) As IPluginRegistrationStatus
    Function RegisterPlugin(ByVal plugin As clsAvailablePlugin, ByVal dependingFiles As IEnumerable(Of String)) As IPluginRegistrationStatus

End Interface
