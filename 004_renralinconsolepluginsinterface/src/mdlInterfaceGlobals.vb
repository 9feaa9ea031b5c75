''' <summary>
''' Defines the common namespace for Console and Plugins programming interface objects.
''' </summary>
Public Module mdlInterfaceGlobals
    ''' <summary>
    ''' Defines the <c>Console</c> programming namespace.
    ''' </summary>
    Public Const gsConsoleNamespace As String = "renralin.console"
    ''' <summary>
    ''' Defines the <c>Plugins</c> programming namespace.
    ''' </summary>
    Public Const gsPluginNamespace As String = "renralin.plugins.console"

End Module
