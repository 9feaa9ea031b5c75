' Lets a running process notice plugin registrations made after its first check. SetUpdateTime
' writes the current time into a registry value, and CheckUpdateState compares that value with a
' baseline taken at this process's first check, showing a restart hint at most once. Both fields
' are Shared, so the baseline and the shown flag belong to the process, not to an instance.
Imports System.Globalization
Imports renralin.framework
Imports System.Windows.Forms
Imports bravovel.globals.[shared].Abkapselung

Public Class PluginUpdateTimeManager
    Implements IPluginUpdateTimeManager

    Private Shared mShouldUpdateMessageShown As Boolean
    Private Shared mLastUpdate As Nullable(Of DateTime)

    Private ReadOnly Property ShouldUpdateMessageShown As Boolean
        Get
            Return mShouldUpdateMessageShown
        End Get
    End Property

    Private ReadOnly Property LastUpdate As DateTime
        Get
            ' The baseline is fixed the first time it is read and never changes afterwards.
            If Not mLastUpdate.HasValue Then
                mLastUpdate = DateTime.Now
            End If
            Return mLastUpdate.Value
        End Get
    End Property

    Private Function ShouldUpdate() As Boolean
        Dim culture As New CultureInfo("de-DE")
        Try
            ' The baseline also serves as the default for the registry read; formatting drops
            ' sub-second digits, so a missing value parses back to a time no later than the
            ' baseline and no update is reported.
            Dim defaultLastInstalledModuleUpdateTime As String = LastUpdate.ToString(culture)
            Dim stringLatestModuleInstallTime As String = mdlGlobalRegistry.gsGetRegistry("System", "Update", "System", "LatestModuleInstalled", defaultLastInstalledModuleUpdateTime)
            Dim latestModuleInstallTime As DateTime = DateTime.Parse(stringLatestModuleInstallTime, culture)
            ' Example: the first check at 09:00:00 sets the baseline; a registration writes
            ' 10:15:00; the next check parses that later time and shows the message. Any read or
            ' parse error counts as no update.
            Return DateTime.Compare(latestModuleInstallTime, LastUpdate) > 0
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Sub ShowUpdateMessage()
        If ShouldUpdateMessageShown Then
            Exit Sub
        End If
        MessageBox.Show(Translate("Es sind neue Updates für die app.box verfügbar. Sie sollten Ihre aktuellen Arbeiten speichern  und das Programm neu starten."), Translate("Update(s) verfügbar"), MessageBoxButtons.OK, MessageBoxIcon.Information)
        mShouldUpdateMessageShown = True
    End Sub

    Public Sub CheckUpdateState() Implements IPluginUpdateTimeManager.CheckUpdateState
        If ShouldUpdateMessageShown Then
            Exit Sub
        End If

        If ShouldUpdate() Then
            ShowUpdateMessage()
        End If
    End Sub

    Public Sub SetUpdateTime() Implements IPluginUpdateTimeManager.SetUpdateTime
        Dim culture As New CultureInfo("de-DE")
        Dim stringLatestModuleInstallTime As String = DateTime.Now.ToString(culture)
        mdlGlobalRegistry.gbWriteRegistry("System", "Update", "System", "LatestModuleInstalled", stringLatestModuleInstallTime)
    End Sub
End Class
