' Holds the main form reference for obsolete callers, filled lazily from goApplicationMainForm on
' first read, and detaches a form from its MDI parent on request.
Imports System.Windows.Forms


''' <summary>
''' Hilfsklasse Kapselt alle MDI-spezifischen Aufrufe
''' </summary>
<System.Diagnostics.DebuggerStepThrough()>
Public Module MDIExtensions

    Private mMainForm As Form

    <Obsolete("Kein MDI mehr!")>
    Public Property RenraLinMainform As Form
        Get
            ' Until a form is found, every read asks goApplicationMainForm again, so a Nothing
            ' there is not cached.
            If mMainForm Is Nothing Then
                mMainForm = goApplicationMainForm
            End If
            Return mMainForm
        End Get
        Set(ByVal value As Form)
            mMainForm = value
        End Set
    End Property

    <Obsolete("Kein MDI mehr!")>
    Public Sub RemoveFromMainTab(formToRemove As Form)
        formToRemove.MdiParent = Nothing
    End Sub

    <Obsolete("Kein MDI mehr!")>
    Public Sub AddToMainTab(formToAdd As Form)
    End Sub

End Module
