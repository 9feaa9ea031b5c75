' Lists the application's configuration files under unique display names and checks that two
' plugin libraries lie beside the executable. GetConfigFiles scans the .cfg paths from
' GetAllConfigurationPaths and keeps the settings that load and report themselves valid. It then
' names each one through GetFreeFileName, so that equal configuration names never collide as
' dictionary keys. GetConfigFilesListItems wraps that dictionary as list items, and
' ImportConfigFile puts a file into the cfg folder, where the next scan finds it.
Imports System.IO
Imports System.Windows.Forms
Imports DevExpress.XtraEditors
Imports bravovel.globals.shared
Imports bravovel.globals.shared.Misc

''' <summary>
''' Contains functionality to access globals for app.box using plugins
''' </summary>
Public NotInheritable Class RenraLinGlobals
    ''' <summary>
    ''' Private constructor: the class has only shared members and is never instantiated.
    ''' </summary>
    Private Sub New()
    End Sub

    Public Shared Sub CheckAndRegisterBasicPlugins()
        Dim sPluginAdmin As String = Path.Combine(Path.GetDirectoryName(Application.ExecutablePath),
                                                  "renralin.plugins.console.administration.dll")
        Dim sPluginBasics As String = Path.Combine(Path.GetDirectoryName(Application.ExecutablePath),
                                                  "renralin.plugins.console.basics.dll")

        ' Both files must exist; if either is missing, the user sees one error message and the
        ' application is asked to exit.
        If Not File.Exists(sPluginAdmin) OrElse Not File.Exists(sPluginBasics) Then
            XtraMessageBox.Show("Das Administrations-Plugin konnte nicht gefunden werden. Die Anwendung muss geschlossen werden. " &
                            "Bitte wenden Sie sich an Ihren Systemadministrator!",
                            "app.box Administration",
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Error)
            Call Application.Exit()
        End If
    End Sub


    ''' <summary>
    ''' Each item pairs a unique display name with its file path.
    ''' </summary>
    Public Shared Function GetConfigFilesListItems() As IEnumerable(Of clsListItem)
        Return GetConfigFiles().Select(Function(file) New clsListItem(file.Key, file.Value)).ToList()
    End Function

    ''' <summary>
    ''' Gets a list of all config files and their display names
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetConfigFiles() As IDictionary(Of String, String)
        ' Only settings that loaded and passed the validity check are collected here; naming
        ' happens afterwards, so duplicates are resolved in scan order.
        Dim lConfigs As New List(Of clsSettings)

        For Each sConfigFilePath As String In GetAllConfigurationPaths()
            Try
                Dim oSettings As New clsSettings With
                        {
                                .gsConfigFile = sConfigFilePath
                        }

                ' Files that load without error but are not valid are skipped silently, unlike
                ' files that throw.
                If Not oSettings.gbValid Then
                    Continue For
                End If

                Call lConfigs.Add(oSettings)
            Catch ex As Exception
                ' A file that throws while loading is reported with its message and stack trace
                ' and then skipped, so one broken file does not stop the others.
                Call MessageBox.Show($"Config-File {sConfigFilePath} konnte nicht geladen werden.{vbCrLf}" +
                                     $"Fehlermeldung:{vbCrLf}" +
                                     $"{ex.Message}{vbCrLf}{vbCrLf}" +
                                     $"Stacktrace:{ex.StackTrace}",
                                     "Fehler beim Laden der Konfiguration",
                                     MessageBoxButtons.OK,
                                     MessageBoxIcon.Exclamation)
            End Try
        Next

        Dim oConfigPathsAndNames As New Dictionary(Of String, String)()

        For Each oConfig As clsSettings In lConfigs
            ' The key is the unique display name and the value is the file path; for example, two
            ' configs both named Test become Test and Test (2).
            Call oConfigPathsAndNames.Add(GetFreeFileName(oConfigPathsAndNames, oConfig.gsConfigName, 1), oConfig.gsConfigFile)
        Next

        Return oConfigPathsAndNames
    End Function

    ''' <summary>
    ''' Copies a .cfg file into the cfg folder beside the executable, over an earlier copy, and
    ''' returns the copy's path; a file chosen in that folder is used as it is.
    ''' </summary>
    Public Shared Function ImportConfigFile(sFile As String) As String
        Dim sCopy As String = Path.Combine(Path.GetDirectoryName(Application.ExecutablePath), "cfg", Path.GetFileName(sFile))
        ' Without this comparison, a file already in the cfg folder would be copied onto itself;
        ' the copy also needs the cfg folder, which GetAllConfigurationPaths creates.
        If Path.GetFullPath(sFile) <> sCopy Then File.Copy(sFile, sCopy, True)
        Return sCopy
    End Function

    Private Shared Function GetAllConfigurationPaths() As IEnumerable(Of String)
        Dim sAppDir As String = AppDomain.CurrentDomain.BaseDirectory
        Dim sConfigDir As String = IO.Path.Combine(sAppDir, "cfg")

        If Not IO.Directory.Exists(sConfigDir) Then
            Call IO.Directory.CreateDirectory(sConfigDir)
        End If

        ' Files from the application folder come before those in cfg; subfolders are not searched.
        Return {sAppDir, sConfigDir}.SelectMany(Function(directory) IO.Directory.GetFiles(directory, "*.cfg"), Function(directory, file) file).ToArray()
    End Function


    ''' <summary>
    ''' Tries filename, then filename (2), filename (3) and so on, recursing until a key not yet in
    ''' configs is found; iteration 1 stands for the bare name.
    ''' </summary>
    Private Shared Function GetFreeFileName(configs As IDictionary(Of String, String), filename As String, iteration As Integer) As String
        Dim sTemp As String = If(
                                 iteration = 1,
                                 filename,
                                 $"{filename} ({iteration})")
        Return If(
                  configs.ContainsKey(sTemp),
                  GetFreeFileName(configs, filename, iteration + 1),
                  sTemp)
    End Function
End Class
