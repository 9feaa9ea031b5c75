''' <summary>
''' Wraps a plugin load failure in an exception whose German message names the plugin and repeats
''' the cause's message.
''' </summary>
Friend Class PluginLoadException
    Inherits Exception

    Public Sub New(pluginName As String, innerException As Exception)

        ' The inner exception is also kept as InnerException, and vbCrLf puts its message on its
        ' own line.
        MyBase.New(String.Format("Das Plugin {0} konnte nicht geladen werden. Möglichweise ist die Datei beschädigt.{1}" & _
                                 "Weitere Details: {2}", pluginName, vbCrLf, innerException.Message), innerException)
    End Sub
End Class
