' Defines a form tag with a read-only key and plugin, plus settable parameter and tag objects.
Imports renralin.console.plugins.[interface]

Public Interface IFormTag

    ReadOnly Property FormKey() As String
    ReadOnly Property Plugin() As clsAvailablePlugin
    Property Parameter() As Object
    Property Tag() As Object

End Interface
