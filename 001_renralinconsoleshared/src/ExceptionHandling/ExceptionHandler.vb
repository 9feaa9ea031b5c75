' Turns exceptions into an error dialog with bug-report settings attached. Each entry point builds
' the full text with CreateExceptionText, a one-line summary and a BugScoutSettings with
' ForceNewBug off. It then passes an IErrorInfo and those settings to the ShowExceptionForm
' overload, which opens the modal dialog and disposes it when it closes. Reflection type-load
' failures are rewritten into a list of missing DLLs, or into their loader messages, before they
' are shown. SendBug is the separate path that actually posts a report.
Imports renralin.console.plugins.interface
Imports System.Linq

Namespace ExceptionHandling
    Public NotInheritable Class ExceptionHandler
        Private Sub New()
        End Sub
        ''' <summary>
        ''' The summary reads "Source Type.Method - Unhandled Exception: message". The caption and
        ''' description passed in are used only for ordinary exceptions; the type-load branch
        ''' supplies its own caption and description.
        ''' </summary>
        Public Shared Sub ShowExceptionForm(msgBoxCaption As String, msgBoxDescription As String, ex As Exception)
            Dim exceptionText As String = CreateExceptionText(ex)
            Dim summary As String = String.Format("{0} {1} - Unhandled Exception: {2}", ex.Source, GetTargetSiteInfo(ex.TargetSite), ex.Message)
            Dim bugSettings As New BugScoutSettings(summary, exceptionText, False)

            Dim errorInfo As New ErrorInfo(msgBoxCaption, msgBoxDescription, exceptionText)
            Dim bIsTypeLoadException = TypeOf ex Is Reflection.ReflectionTypeLoadException
            If bIsTypeLoadException = True Then
                Dim typeLoadException = TryCast(ex, Reflection.ReflectionTypeLoadException)
                Dim loaderExceptions = typeLoadException.LoaderExceptions
                ' Each FileNotFoundException message is cut after its first double quote and up to
                ' the next comma or its end, then ".dll" is appended: text "Foo, Version=1.0 gives
                ' Foo.dll.
                Dim loaderMessage As String = [String].Join(",", loaderExceptions.Where(Function(exe) TypeOf exe Is System.IO.FileNotFoundException).[Select](Function(exe) New With {
                .OriginalException = exe,
                .name = exe.Message.Substring(exe.Message.IndexOf("""") + 1)
            }).[Select](Function(a) a.name.Split(","c)(0) & ".dll").ToArray())

                ' An empty result means no loader exception was a FileNotFoundException, so the
                ' code goes on to join every loader message instead.
                If Not [String].IsNullOrEmpty(loaderMessage) Then
                    ShowExceptionForm(New ErrorInfo("FileNotFound", "Fehler beim Laden folgender DLL/DLLs: " & loaderMessage, exceptionText), bugSettings)
                    Return
                End If
                loaderMessage = [String].Join(",", loaderExceptions.[Select](Function(x) x.Message).ToArray())

                ShowExceptionForm(New ErrorInfo("TypeLoadException", "Fehler beim laden", loaderMessage & vbCr & vbLf & vbCr & vbLf & exceptionText), bugSettings)
                Return
            End If

            ' Exceptions whose message contains this reference-error type name are dropped
            ' silently: no dialog is shown and no bug settings are offered.
            If Not ex.Message.Contains("Infragistics.Win.CalcEngine.UltraCalcReferenceError") Then
                ShowExceptionForm(errorInfo, bugSettings)
            End If
        End Sub

        ''' <summary>
        ''' Yields "DeclaringType.Method" when a declaring type exists and just the method name when
        ''' it does not. It returns an empty string when the exception carries no target site.
        ''' </summary>
        Private Shared Function GetTargetSiteInfo(targetSite As System.Reflection.MethodBase) As String
            If targetSite Is Nothing Then
                Return String.Empty
            End If
            If targetSite.DeclaringType Is Nothing Then
                Return targetSite.Name
            End If
            Return String.Format("{0}.{1}", targetSite.DeclaringType.Name, targetSite.Name)
        End Function

        Public Shared Sub ShowExceptionForm(errorInfo As IErrorInfo)
            Using exceptionDialog As New frmErrorDisplay(errorInfo.Caption, errorInfo.Description, errorInfo.ErrorMessage)
                exceptionDialog.ShowDialog()
            End Using
        End Sub
        Public Shared Sub ShowExceptionForm(errorInfo As IErrorInfo, bugSettings As IBugScoutSettings)
            Using exceptionDialog As New frmErrorDisplay(errorInfo.Caption, errorInfo.Description, errorInfo.ErrorMessage, bugSettings)
                exceptionDialog.ShowDialog()
            End Using
        End Sub

        ''' <summary>
        ''' Unlike the general ShowExceptionForm, this always shows the dialog, with a fixed caption
        ''' and a description that names the plugin.
        ''' </summary>
        Public Shared Sub HandlePluginLoadException(pluginName As String, ex As Exception)
            Dim exceptionText As String = CreateExceptionText(ex)
            Dim summary As String = String.Format("Plugin {0} konnte nicht geladen werden", pluginName)
            Dim bugSettings As New BugScoutSettings(summary, exceptionText, False)

            Dim errorInfo As New ErrorInfo("Fehler beim Laden eines Plugins", String.Format("Das Plugin {0} konnte aufgrund eines Fehlers nicht ordnungsgemäß geladen werden. " & vbCr & vbLf & "Es kann sein, das dadurch dem Plugin zugeordnete Menüpunkte nicht zur Verfügung stehen oder nicht ordnungsgemäß funktionieren.", pluginName), exceptionText)
            ShowExceptionForm(errorInfo, bugSettings)
        End Sub

        ''' <summary>
        ''' Recurses down the InnerException chain. A wrapper around one cause yields its "Exception
        ''' Message: ... Stacktrace: ..." block, then a blank line, then "Inner Exception Message:
        ''' ..." for the cause.
        ''' </summary>
        Public Shared Function CreateExceptionText(ex As Exception) As String
            Dim buf As String = String.Format("Exception Message: {0}{1}Stacktrace: {2}{1}", ex.Message, vbCr & vbLf, ex.StackTrace)

            If Not ex.InnerException Is Nothing Then
                buf &= String.Format("{0}Inner {1}", vbCr & vbLf, CreateExceptionText(ex.InnerException))
            End If
            Return buf
        End Function

        ''' <summary>
        ''' Builds the report through DefaultBug, so the endpoint, user and project come from its
        ''' constants. The POST runs synchronously, and any network error reaches the caller.
        ''' </summary>
        Public Shared Sub SendBug(bugSettings As IBugScoutSettings)
            Dim bug As BugScout = BugScout.DefaultBug(bugSettings)
            bug.Send()
        End Sub
    End Class
End Namespace
