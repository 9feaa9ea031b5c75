' Opens or prints a document through the Windows shell with the ShellExecute call from
' mdlGlobalWindowsSystem, and passes back its result unchanged. An optional form supplies the
' owner window handle for the shell call. Each overload only gathers arguments and forwards them.
Imports System.Windows.Forms
Imports bravovel.globals.shared.Misc.mdlGlobalWindowsSystem

Namespace Misc

    Public Module mdlGlobalIO

        '''---------------------------------------------------------------------------------------
        ''' <summary>
        ''' Dokument öffnen.
        ''' </summary>
        ''' <param name="sFileName">Name des Dokuments</param>
        ''' <returns>Fehlernummer (0=Kein Fehler)</returns>
        '''---------------------------------------------------------------------------------------
        Public Function gFileOpen(ByVal sFileName As String, Optional ByVal oForm As Form = Nothing) As Integer
            ' Forwards to the overload below with an empty parameter string, so both overloads
            ' share one code path.
            Return gFileOpen(sFileName, "", oForm)
        End Function

        '''---------------------------------------------------------------------------------------
        ''' <summary>
        ''' Dokument öffnen.
        ''' </summary>
        ''' <param name="sFileName">Name des Dokuments</param>
        ''' <param name="sParams">Parameters</param>
        ''' <returns>Fehlernummer (0=Kein Fehler)</returns>
        '''---------------------------------------------------------------------------------------
        Public Function gFileOpen(ByVal sFileName As String, ByVal sParams As String, Optional ByVal oForm As Form = Nothing) As Integer
            ' Without a form, the owner window handle stays IntPtr.Zero, so the shell call runs
            ' with no owner window.
            Dim hFrm As IntPtr = IntPtr.Zero
            If oForm IsNot Nothing Then hFrm = oForm.Handle
            ' The "open" verb lets the shell choose the program for the file, and sShowCmd
            ' SW_NORMAL shows it in a normal window.
            gFileOpen = ShellExecute(hFrm, "open", sFileName, sParams, 0L, SW_NORMAL)
        End Function

        '''---------------------------------------------------------------------------------------
        ''' <summary>
        ''' Dokument drucken.
        ''' </summary>
        ''' <param name="fName">Name des zu druckenden Dokuments.</param>
        '''----------------------------------------------------------------------------------------
        Public Function gFilePrint(ByVal fName As String, Optional ByVal oForm As Form = Nothing) As Integer
            Dim hFrm As IntPtr = IntPtr.Zero
            If oForm IsNot Nothing Then hFrm = oForm.Handle

            ' Uses the "print" verb, which prints the file instead of opening it, and passes no
            ' extra parameters.
            gFilePrint = ShellExecute(hFrm, "print", fName, IntPtr.Zero, 0&, SW_NORMAL)
        End Function

    End Module

End Namespace
