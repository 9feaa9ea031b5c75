' Sends timestamped, level-prefixed log lines to one registered viewer callback. While no viewer
' is attached, lines are held in a capped list. Attaching a viewer replays that list and then
' discards it, so messages logged before startup still reach the viewer. Removing the viewer makes
' later lines buffer again.
Imports renralin.framework

Public Class LogProvider
    ''' <summary>
    ''' Stays Nothing until the first line is buffered, and becomes Nothing again after a replay.
    ''' </summary>
    Private Shared _logstack As List(Of String)
    Private Shared _logfunc As Action(Of String)

    Public Shared Sub AddLogViewer(action As Action(Of String))
        ' A new viewer replaces any earlier one; only the new viewer receives the replayed lines.
        _logfunc = action


        If _logstack IsNot Nothing AndAlso _logstack.Any() Then
            For Each s In _logstack
                _logfunc.Invoke(s)
            Next
            _logstack.Clear()
            _logstack = Nothing
        End If
    End Sub

    Public Shared Sub RemoveLogViewer()
        _logfunc = Nothing
    End Sub


    Public Shared Sub Debug(text As String)
        ' Blank or whitespace-only messages are ignored at every level.
        If String.IsNullOrWhiteSpace(text) Then Exit Sub
        Log("[Debug] " & text)
    End Sub


    Public Shared Sub Info(text As String)
        If String.IsNullOrWhiteSpace(text) Then Exit Sub
        Log("[Info] " & text)
    End Sub


    Public Shared Sub Warn(text As String)
        If String.IsNullOrWhiteSpace(text) Then Exit Sub
        Log("[Warning] " & text)
    End Sub
    Public Shared Sub Warn(ex As Exception)
        Warn(ex.ToString())
    End Sub

    Public Shared Sub [Error](text As String)
        If String.IsNullOrWhiteSpace(text) Then Exit Sub
        Log("[Error] " & text)
    End Sub
    Public Shared Sub [Error](ex As Exception)
        [Error](ex.ToString())
    End Sub


    Private Shared Sub Log(text As String)
        ' The tt designator is appended even though HH already gives a 24-hour time.
        InnerLog(DateTime.Now.ToString("dd.MM.yyyy HH:mm:ss.fff tt") & " " & text)
    End Sub

    Private Shared Sub InnerLog(text As String)
        If _logfunc Is Nothing Then
            If _logstack Is Nothing Then _logstack = New List(Of String)
            If _logstack.Any() Then
                ' Once the list holds 1000 lines, the oldest is removed before each add, so the
                ' size stays at 1000.
                If _logstack.Count >= 1000 Then _logstack.RemoveAt(0)
            End If

            _logstack.Add(text)
        Else
            Try
                ' Exceptions from the viewer are swallowed so logging never throws to the caller;
                ' the line is then neither shown nor buffered.
                _logfunc.Invoke(text)
            Catch ex As Exception

            End Try
        End If
    End Sub

End Class
