' Registers a plugin in the application database. The assembly row goes into APP_Plugins, the
' assembly and its dependent files are stored as binary data in SYS_Files, and its navigation menu
' items are saved through PluginMenuInformation. A registration by file path first loads the
' assembly and picks its plugin class, then continues along the same path as a registration given
' a ready clsAvailablePlugin. SavePluginInDatabase runs the delete of old data, the insert, the
' file upload and the menu save inside one transaction scope. It completes the scope only when
' every step succeeded and no error message was collected; otherwise it returns a status that
' carries those messages.
Option Strict On
Imports System.Reflection
Imports renralin.framework
Imports renralin.console.plugins.[Interface]
Imports System.IO
Imports renralin.framework.navigation
Imports bravovel.globals.[shared]
Imports bravovel.globals.[shared].Misc
Imports renralin.console.[shared].Extensions
Imports System.Transactions

Public Class PluginRegistrator
    Implements IPluginRegistrator

    Public Function RegisterPlugin(pluginFileName As String, dependingFiles As IEnumerable(Of String)) As IPluginRegistrationStatus Implements IPluginRegistrator.RegisterPlugin

        ' A Nothing dependency list is replaced by an empty one, so the later loop over
        ' dependencies never receives Nothing.
        Return SaveAssemblyInDatabase(pluginFileName, If(dependingFiles, New List(Of String)))
    End Function

    Public Function RegisterPlugin(plugin As clsAvailablePlugin, dependingFiles As IEnumerable(Of String)) As IPluginRegistrationStatus Implements IPluginRegistrator.RegisterPlugin

        Return SavePluginInDatabase(plugin, If(dependingFiles, New List(Of String)))
    End Function

    Private Function SaveAssemblyInDatabase(sPluginFile As String, dependencies As IEnumerable(Of String)) As IPluginRegistrationStatus

        ' A missing file is reported as a failed status rather than as an exception.
        If File.Exists(sPluginFile) = False Then
            Return New PluginRegistrationStatus(
                String.Format(Translate("Datei {0} existiert nicht."), sPluginFile))
        End If

        Dim oAssembly = System.Reflection.Assembly.LoadFile(sPluginFile)
        If oAssembly Is Nothing Then
            Return New PluginRegistrationStatus(
            String.Format(Translate("Assembly konnte nicht aus {0} geladen werden."), sPluginFile))
        End If

        Dim types = oAssembly.GetTypes()
        ' Keeps public types without the Abstract attribute; because interfaces carry that
        ' attribute, they are excluded as well.
        Dim allPublicTypes As IEnumerable(Of Type) = types.Where(Function(ty) (ty.IsPublic) AndAlso (ty.Attributes And TypeAttributes.Abstract) <> TypeAttributes.Abstract)
        ' The interface is looked up by its simple name, ignoring case, so a type implementing any
        ' interface named IPlugin matches; when several types match, only the first is registered.
        Dim pluginTypes As IEnumerable(Of Type) = (From a As Type In allPublicTypes Let typeInterface As Type = a.GetInterface(GetType(IPlugin).Name, True) Where typeInterface IsNot Nothing Select a).ToArray()
        Dim oMyPluginKlasse As Type = pluginTypes.FirstOrDefault()
        If oMyPluginKlasse Is Nothing Then
            Return New PluginRegistrationStatus(
                String.Format(Translate("Assembly {0} enthält keine öffentliche Klasse vom Interface IPlugin."), oAssembly.FullName))
        End If

        Dim oAvailablePlugin As New clsAvailablePlugin(oAssembly, oMyPluginKlasse.FullName)
        Return SavePluginInDatabase(oAvailablePlugin, dependencies)
    End Function

    Private Function SavePluginInDatabase(ByVal plugin As clsAvailablePlugin, dependencies As IEnumerable(Of String)) As IPluginRegistrationStatus

        If plugin Is Nothing OrElse plugin.Plugin Is Nothing Then
            Return New PluginRegistrationStatus("Objekt ist NULL")
        End If

        ' All steps below share one transaction scope. Leaving the Using block without Complete
        ' discards their deletes and inserts, so a failed registration leaves the earlier data in
        ' place.
        Using scope = CreateTransactionScope(mdlGlobalFramework.goData.oAppData, 180)
            Dim bSuccess As Boolean = True
            Dim errorMessages As New List(Of String)
            ' A thrown exception only adds a message and leaves bSuccess unchanged, so the final
            ' check also requires an empty message list. Example: DeletePlugin throws, bSuccess
            ' stays True and InsertPlugin still runs, but the one collected message makes the
            ' whole result a failure.
            Try
                bSuccess = DeletePlugin(plugin)
            Catch ex As Exception
                Dim errorMessage As String = String.Format(Translate("Fehler beim Löschen der alten Daten.{0}[{1}]"), vbNewLine, ex.Message)
                errorMessages.Add(errorMessage)
            End Try
            Try
                ' Because of AndAlso, InsertPlugin is skipped when DeletePlugin returned False.
                bSuccess = bSuccess AndAlso InsertPlugin(plugin)
            Catch ex As Exception
                Dim errorMessage As String = String.Format(Translate("Fehler beim Speichern der Plugininformationen.{0}[{1}]"), vbNewLine, ex.Message)
                errorMessages.Add(errorMessage)
            End Try
            ' Files are saved even after an earlier step failed, so their messages end up in the
            ' same status; the menu, by contrast, is written only while bSuccess is still True.
            Dim filesErrorMessages = SaveFiles(plugin, dependencies)
            bSuccess = bSuccess AndAlso filesErrorMessages.Count = 0
            errorMessages.AddRange(filesErrorMessages)
            Try
                If bSuccess Then
                    Dim menuErrorMessages = SaveMenu(plugin)
                    bSuccess = bSuccess AndAlso menuErrorMessages.Count = 0
                    errorMessages.AddRange(menuErrorMessages)
                End If
            Catch ex As Exception
                Dim errorMessage As String = String.Format(Translate("Fehler beim Speichern des Menübaums.{0}[{1}]"), vbNewLine, ex.Message)
                errorMessages.Add(errorMessage)
            End Try
            If bSuccess AndAlso errorMessages.Count = 0 Then
                ' Stamped inside the transaction, so other workstations are only prompted by a
                ' registration that succeeded.
                Dim updateTimeManager As New PluginUpdateTimeManager()
                updateTimeManager.SetUpdateTime()
                scope.Complete()
                Return New PluginRegistrationStatus()
            Else
                ' The failure status receives all collected messages; when a step only returned
                ' False without throwing, this list can be empty.
                Return New PluginRegistrationStatus(errorMessages)
            End If
        End Using
    End Function

    ''' <summary>
    ''' Removes any earlier registration under the same assembly file name: its APP_Plugins row, its
    ''' own SYS_Files row and every file stored with DependsOn pointing at it, plus all APP_Menu
    ''' rows of the plugin class. The deletes are chained with AndAlso, so the first one returning
    ''' False skips the rest and the result is False.
    ''' </summary>
    Private Function DeletePlugin(plugin As clsAvailablePlugin) As Boolean
        Dim namePara As New Dictionary(Of String, Object)
        ' Only the file name without its directory serves as the key, so plugin files with the
        ' same name in different folders share the same rows.
        namePara.Add("@Filename", Path.GetFileName(plugin.AssemblyPath))
        namePara.Add("@PluginClass", plugin.ClassName)
        Dim sDelSql As String
        Dim sDelSysFiles As String
        Dim sDelMenuSql As String

        sDelSql = String.Format("DELETE FROM {0} WHERE AssemblyFileName = @Filename", "APP_Plugins")
        sDelSysFiles = String.Format("DELETE FROM {0} WHERE Filename = @Filename OR DependsOn = @Filename", "SYS_Files")
        sDelMenuSql = String.Format("DELETE FROM {0} WHERE PluginClass = @PluginClass", "APP_Menu")

        With renralin.framework.mdlGlobalFramework.goData.oAppData
            Return .ExecuteSQL(sDelSql, namePara) AndAlso
                .ExecuteSQL(sDelSysFiles, namePara) AndAlso
                .ExecuteSQL(sDelMenuSql, namePara)
        End With
    End Function

    Private Function InsertPlugin(plugin As clsAvailablePlugin) As Boolean
        Dim file As String
        Dim param As New Dictionary(Of String, Object)
        Dim sInsert As String

        file = Path.GetFileName(plugin.AssemblyPath)
        param.Add("@AssemblyFileName", file)
        param.Add("@PluginName", plugin.Name)
        param.Add("@DisplayName", plugin.DisplayName)
        param.Add("@PluginClass", plugin.ClassName)
        ' The plugin instance is asked through goMessage whether it offers settings dialogs; Nz
        ' turns a Nothing answer into False, and gnBoolToInt stores the Boolean as an integer.
        param.Add("@HasSettingsDialog", gnBoolToInt(CBool(Nz(plugin.Plugin.goMessage(Nothing, "abx.HasSettingsDialog", Nothing, Nothing), False))))
        param.Add("@HasUserSettingsDialog", gnBoolToInt(CBool(Nz(plugin.Plugin.goMessage(Nothing, "abx.HasUserSettingsDialog", Nothing, Nothing), False))))
        param.Add("@MustInitialize", Convert.ToInt32(plugin.MustInitialize))
        param.Add("@Aktiv", -1)
        param.Add("@Fileversion", plugin.Version)
        param.Add("@PluginFile", file)

        sInsert = String.Format("INSERT INTO {0} (AssemblyFileName, PluginName, DisplayName, PluginClass, HasSettingsDialog, HasUserSettingsDialog, MustInitialize, Aktiv, FileVersion, PluginFile) VALUES (@AssemblyFileName, @PluginName, @DisplayName, @PluginClass, @HasSettingsDialog, @HasUserSettingsDialog, @MustInitialize, @Aktiv, @FileVersion, @PluginFile)", "APP_Plugins")

        Return renralin.framework.mdlGlobalFramework.goData.oAppData.ExecuteSQL(sInsert, param)
    End Function

    ''' <summary>
    ''' Menu items of all sections are flattened into one list; errors for single items are
    ''' collected while the loop continues with the remaining items.
    ''' </summary>
    Private Function SaveMenu(plugin As clsAvailablePlugin) As IEnumerable(Of String)
        Dim menuTree = clsNavigationMenu.GetFromPlugin(plugin)
        Dim menuItems = menuTree.Sections.SelectMany(Function(section) section.MenuItems, Function(section, item) item).ToArray()
        Dim errorMessages As New List(Of String)
        For Each menuItem In menuItems
            errorMessages.AddRange(InsertPluginMenu(plugin, menuItem))
        Next
        Return errorMessages
    End Function

    ''' <summary>
    ''' The assembly is stored with DependsOn Nothing and each dependency with DependsOn set to the
    ''' assembly's file name. This is what lets DeletePlugin remove the dependencies together with
    ''' the assembly on the next registration.
    ''' </summary>
    Private Function SaveFiles(plugin As clsAvailablePlugin, dependencies As IEnumerable(Of String)) As IEnumerable(Of String)
        Dim assemblyFile As String = plugin.AssemblyPath

        Dim errorMessage As String = SaveFile(assemblyFile, Nothing)
        Dim errorMessages As New List(Of String)
        If errorMessage.IsFilled() Then
            errorMessages.Add(errorMessage)
        End If
        For Each dependency As String In dependencies
            errorMessage = SaveFile(dependency, Path.GetFileName(assemblyFile))
            If errorMessage.IsFilled() Then
                errorMessages.Add(errorMessage)
            End If
        Next
        Return errorMessages
    End Function

    ''' <summary>
    ''' Returns an empty string on success and a translated message otherwise; a missing file is
    ''' reported this way, and only errors from the database write are caught.
    ''' </summary>
    Private Function SaveFile(sFilename As String, sDependsOn As String) As String
        Dim sUpdateSql As String
        Dim bytDatei() As Byte
        Dim oSqlParams As Dictionary(Of String, Object)

        If File.Exists(sFilename) = False Then
            Return String.Format(Translate("Datei {0} existiert nicht."), sFilename)
        End If

        ' Rows are keyed by the bare file name, so an existing row is updated in place. A
        ' dependency file shared by two plugins therefore keeps only the DependsOn of the plugin
        ' that saved it last.
        Dim fileExists = FileExistsInDatabase(Path.GetFileName(sFilename))

        If fileExists Then
            sUpdateSql = String.Format("UPDATE {0} SET DependsOn = @DependsOn, Data = @Datei WHERE Filename = @Filename", "SYS_Files")
        Else
            sUpdateSql = String.Format("INSERT INTO {0} (Filename, DependsOn, Data) VALUES (@Filename, @DependsOn, @Datei)", "SYS_Files")
        End If

        oSqlParams = New Dictionary(Of String, Object)
        oSqlParams.Add("@DependsOn", sDependsOn)
        oSqlParams.Add("@Filename", Path.GetFileName(sFilename))
        ' The whole file is read into memory and passed as the @Datei byte-array parameter.
        Using fs As New FileStream(sFilename, FileMode.Open, FileAccess.Read)
            ReDim bytDatei(Convert.ToInt32(fs.Length) - 1)
            fs.Read(bytDatei, 0, bytDatei.Length)
            oSqlParams.Add("@Datei", bytDatei)
        End Using

        Try
            mdlGlobalFramework.goData.oAppData.ExecuteSQL(sUpdateSql, oSqlParams)
            Return String.Empty
        Catch ex As Exception
            Return String.Format(Translate("Fehler beim Speichern der Datei <{0}>{1}[{2}]"), Path.GetFileName(sFilename), vbNewLine, ex.Message)
        End Try
    End Function

    Private Function FileExistsInDatabase(filename As String) As Boolean
        Dim parameters = New Dictionary(Of String, Object)()
        parameters.Add("@Filename", filename)
        Return mdlGlobalFramework.goData.oAppData.ExistsRow("SYS_Files", "Filename = @Filename", parameters)
    End Function

    Private Function InsertPluginMenu(oPlugin As clsAvailablePlugin, oMenuItem As clsMenuItem) As IEnumerable(Of String)

        ' Items without a Command act as submenus: they are not saved themselves, and the method
        ' recurses into their children, so only items that carry a command are saved through
        ' PluginMenuInformation.
        If oMenuItem.Command Is Nothing Then
            Return oMenuItem.MenuItems.SelectMany(Function(subMenu) InsertPluginMenu(oPlugin, subMenu), Function(subMenu, errorMessage) errorMessage).ToList()
        End If

        Dim oPluginMenuInformation As New PluginMenuInformation(oMenuItem, oPlugin)
        Dim oPara As IDictionary(Of String, Object) = oPluginMenuInformation.GetParameters()
        Try
            oPluginMenuInformation.Save()
            Return New List(Of String)
        Catch ex As Exception
            ' A failure in one item yields a single message naming the section key, item key and
            ' path; sibling items are still processed.
            Return {String.Format(Translate("Fehler beim Speichern des Menüs <{0}.{1}>{2}Path: {3}{2}[{4}]"), oMenuItem.Section.Key, oMenuItem.Key, vbNewLine, oMenuItem.Path, ex.Message)}
        End Try
    End Function

End Class
