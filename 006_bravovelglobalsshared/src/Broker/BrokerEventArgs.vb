Namespace Broker

    ' Arguments of the Before... events: a handler sets Cancel to stop what is about to happen.

    Public Class BeforeSaveEventArgs
        Inherits ComponentModel.CancelEventArgs
    End Class

    Public Class BeforeDeleteEventArgs
        Inherits ComponentModel.CancelEventArgs
    End Class

    Public Class BeforeStartEventArgs
        Inherits ComponentModel.CancelEventArgs

        Public Sub New(ByVal dtStart As Date)
            Start = dtStart
        End Sub

        Public ReadOnly Property Start As Date
    End Class

    ''' <summary>
    ''' A stop either at an end time or after a duration.
    ''' </summary>
    Public Class BeforeStopEventArgs
        Inherits ComponentModel.CancelEventArgs

        Public Sub New(ByVal dtEnde As Date)
            Ende = dtEnde
        End Sub

        Public Sub New(ByVal nDauer As Double)
            Dauer = nDauer
        End Sub

        Public ReadOnly Property Ende As Date
        Public ReadOnly Property Dauer As Double
    End Class

End Namespace
