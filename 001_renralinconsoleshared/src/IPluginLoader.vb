''' <summary>
''' Loads plugins and takes an Action(Of String) through which messages can be logged.
''' </summary>
Public Interface IPluginLoader

    Sub Load(ByVal splashlog As Action(Of String))

End Interface
