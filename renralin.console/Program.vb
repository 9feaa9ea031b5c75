Imports System.Globalization
Imports System.IO
Imports System.Security.Principal
Imports System.Threading
Imports renralin.console.plugins.interface
Imports renralin.console.shared
Imports renralin.console.shared.Extensions
Imports renralin.console.shared.database
Imports renralin.console.views
Imports renralin.framework
Imports renralin.framework.users

''' <summary>
''' The start of the app.box console: configuration, databases, plugins, user, main window.
''' </summary>
Public Module Program

    <STAThread>
    Public Sub Main(args As String())
        Application.EnableVisualStyles()
        AddHandler Application.ThreadException, Sub(sender, e) ExceptionHandling.ExceptionHandler.ShowExceptionForm("app.box", e.Exception.Message, e.Exception)
        Dim oMainView As MainView = Start(args)
        If oMainView IsNot Nothing Then Application.Run(oMainView)
        Environment.Exit(If(oMainView Is Nothing, 1, 0))
    End Sub

    ''' <summary>
    ''' Runs the start sequence and returns the main window, or Nothing when the console must end.
    ''' </summary>
    Public Function Start(args As String()) As MainView
        Thread.CurrentThread.CurrentCulture = New CultureInfo("de-DE")
        Thread.CurrentThread.CurrentUICulture = New CultureInfo("de-DE")
        LogProvider.AddLogViewer(Sub(sLine) System.Console.Error.WriteLine(sLine))

        ' The connectors come first: the setup assistant edits its connection with their forms.
        clsDatabaseSystems.GetInstance().RegisterDatabaseConnectors(goData)
        Dim sConfigFile As String = sGetConfigFile(args)
        If sConfigFile = "" Then Return Nothing
        goSettings.gsConfigFile = sConfigFile
        If Not goSettings.gbValid OrElse Not goData.gbConnect(goSettings.oDatabaseSettings) Then
            MessageBox.Show(String.Format("Die Datenbank der Konfiguration {0} konnte nicht geöffnet werden.", sConfigFile), "app.box", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return Nothing
        End If
        If Not gbCheckBasicDatabase() Then Return Nothing

        RenraLinGlobals.CheckAndRegisterBasicPlugins()
        Call New PluginLoader().Load(AddressOf LogProvider.Info)
        If Not clsPluginServices.GetInstance().Contains("renralin.plugins.console.administration") OrElse
           Not clsPluginServices.GetInstance().Contains("renralin.plugins.console.basics") Then Return Nothing

        goUserData = oGetOperatingSystemUser()
        If goUserData Is Nothing Then
            MessageBox.Show(String.Format("Für die Anmeldung {0} ist kein app.box-Benutzer eingetragen. Die Anwendung wird beendet.", WindowsIdentity.GetCurrent().Name),
                            "app.box", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return Nothing
        End If
        Call New LoginHandler().Login()
        ' Forms are translated from SYS_SprachenControls into the language set for the user.
        clsResourceManagerProvider.ResourceManagerType = GetType(clsResourceManager)
        clsResourceReader.GetInstance().gSetCultureByKey(gsGetRegistry(goUserData.UserID, , "System", "UserGrundlagen", "Sprache", "CultureKey", "(none)"))
        CheckPromotionCodes()
        Call New PluginUpdateTimeManager().CheckUpdateState()

        Dim oMainView As New MainView()
        goApplicationMainForm = oMainView
        oMainView.LoadMenu()
        Return oMainView
    End Function

    ''' <summary>
    ''' The .cfg named on the command line, else the one found, else one chosen among those found,
    ''' else the one the setup assistant makes; "" when there is none.
    ''' </summary>
    Private Function sGetConfigFile(args As String()) As String
        gsStartWithConfig = If(args.FirstOrDefault(Function(a) a.EndsWith(".cfg", StringComparison.OrdinalIgnoreCase)), "")
        If gsStartWithConfig <> "" Then Return Path.GetFullPath(gsStartWithConfig)

        Dim oConfigs As IDictionary(Of String, String) = RenraLinGlobals.GetConfigFiles()
        If oConfigs.Count = 1 Then Return oConfigs.Values.First()
        If oConfigs.Count > 1 Then
            Using oDialog As New frmRadioSelectDialog(oConfigs.Keys.ToArray())
                Dim iIndex As Integer = oDialog.Execute()
                Return If(iIndex < 0, "", oConfigs.Values(iIndex))
            End Using
        End If
        Using oAssistant As New frmSetupConfigurationAssistant()
            oAssistant.ShowDialog()
            Return If(oAssistant.Filename, "")
        End Using
    End Function

    ''' <summary>
    ''' The SYS_Users user whose login name is the operating-system login (with or without its
    ''' domain), as LoginHandler records it; Nothing when there is none.
    ''' </summary>
    Private Function oGetOperatingSystemUser() As clsUser
        Dim sLogin As String = WindowsIdentity.GetCurrent().Name
        Dim oParams As New Dictionary(Of String, Object) From {{"@Login", sLogin}, {"@User", sLogin.Substring(sLogin.LastIndexOf("\"c) + 1)}}
        Using oTable As DataTable = goData.oAppData.GetQueryData("SELECT UserID FROM SYS_Users WHERE LoginName = @Login OR LoginName = @User", oParams)
            If oTable.Rows.Count = 0 Then Return Nothing
            Return New clsUser(CInt(oTable.Rows(0)("UserID")))
        End Using
    End Function

End Module
