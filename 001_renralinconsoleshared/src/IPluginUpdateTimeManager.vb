''' <summary>
''' Checks the plugin update state and records an update time.
''' </summary>
Public Interface IPluginUpdateTimeManager

    Sub CheckUpdateState()
    Sub SetUpdateTime()

End Interface
