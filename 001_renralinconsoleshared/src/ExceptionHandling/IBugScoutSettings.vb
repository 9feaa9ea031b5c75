' Groups the description, text, area and force-new-bug flag used as exception reporting settings.
Namespace ExceptionHandling

Public Interface IBugScoutSettings

    Property Description() As String
    Property Text() As String
    Property ForceNewBug() As Boolean
    Property Area() As String

End Interface

End Namespace
