Imports System.IO
Imports renralin.console.plugins.interface
Imports renralin.console.shared
Imports renralin.framework
Imports Xunit

Namespace ConsoleShared

    ''' <summary>Plugins registered in and loaded from the console database (part 001).</summary>
    Public Class ConsolePluginTests
        ''' <summary>
        ''' Folder of the test assembly; the registration test looks for its dependency DLL and its
        ''' not-found file name here.
        ''' </summary>
        Private ReadOnly msBin As String = Path.GetDirectoryName(GetType(ConsolePluginTests).Assembly.Location)
        Private ReadOnly msPlugin As String = PluginServicesTests.TestPluginFile

        ''' <summary>
        ''' xUnit builds a new instance for every test, so each test starts from Prepare's state
        ''' with an emptied plugin registry, and a plugin loaded in one test cannot turn a load in
        ''' another into a repeat.
        ''' </summary>
        Public Sub New()
            Prepare()
            clsPluginServices.GetInstance().Clear()
        End Sub

        <Fact>
        Public Sub Plugin_RegisteredTwiceKeepsOneCopy_AndAnnouncesTheUpdate()
            Dim sDependency As String = Path.Combine(msBin, "bravovel.globals.shared.dll")
            Dim oRegistrator As New PluginRegistrator

            ' The same file is registered twice and both calls must succeed; the asserts below
            ' check that the second call replaced the first one's rows and did not add new ones.
            For i = 1 To 2
                Dim oStatus = oRegistrator.RegisterPlugin(msPlugin, {sDependency})
                Assert.True(oStatus.Successful, String.Join(" ", oStatus.ErrorMessages))
            Next

            ' A count of exactly 1 shows that the second registration left one plugin row, with
            ' the settings-dialog flag stored as -1.
            Assert.Equal(1, goData.oAppData.oExecScalar("SELECT COUNT(*) FROM APP_Plugins WHERE PluginName = 'renralin.plugins.console.TestPlugin' AND HasSettingsDialog = -1", 0))
            Dim oFiles = goData.oAppData.oGetQueryData("SELECT Filename, DependsOn FROM SYS_Files ORDER BY Filename").Rows.Cast(Of DataRow).Select(Function(r) r(0) & "|" & r(1).ToString)
            ' SYS_Files gets one row per file, ordered by name. The dependency's row names the
            ' plugin DLL in DependsOn, and the plugin's own row has no dependency, so
            ' DBNull.ToString gives the empty part after "|".
            Assert.Equal({"bravovel.globals.shared.dll|renralin.plugins.console.TestPlugin.dll", "renralin.plugins.console.TestPlugin.dll|"}, oFiles)
            Assert.Equal("Test\Open", goData.oAppData.oLookup("Path", "APP_Menu", "PluginClass = 'renralin.plugins.console.TestPlugin.Plugin'"))
            ' The update announcement is the LatestModuleInstalled registry value, which must no
            ' longer be the empty default.
            Assert.NotEqual("", gsGetRegistry("System", "Update", "System", "LatestModuleInstalled", ""))
            ' The singleton registration path reports a missing file by returning False and
            ' leaving exactly one error message, which contains the file name.
            Assert.False(clsRegisterPlugin.GetInstance().RegisterPlugin(Path.Combine(msBin, "fehlt.dll"), New List(Of String)))
            Assert.Contains("fehlt.dll", clsRegisterPlugin.GetInstance().ErrorMessages.Single())
        End Sub

        <Fact>
        Public Sub Plugin_LoadedWithItsLicenceFromTheDatabase()
            ' The licence is stored under the mixed-case plugin name. GetLicenses keys it in lower
            ' case, as the lookup on the next lines shows.
            goData.oAppData.bExecSQL("INSERT INTO APP_Licenses (Plugin, License) VALUES ('renralin.plugins.console.TestPlugin', '<license><module>renralin.plugins.console.TestPlugin</module></license>')")
            Dim oLoader As New PluginLoader
            Dim oLicenses = oLoader.GetLicenses()
            Assert.Contains("<module>", oLicenses("renralin.plugins.console.testplugin"))

            ' The first load adds the plugin to the services registry. A second load of the same
            ' file into that registry returns False.
            Assert.True(oLoader.LoadPlugin({}, clsPluginServices.GetInstance(), oLicenses, msPlugin))
            Assert.False(oLoader.LoadPlugin({}, clsPluginServices.GetInstance(), oLicenses, msPlugin))
            Dim oPlugin As clsAvailablePlugin = clsPluginServices.GetInstance().GetPluginByFilename(msPlugin)
            ' The loaded plugin is marked for initialisation and carries the parsed module name,
            ' but this plain XML licence is not valid.
            Assert.True(oPlugin.MustInitialize)
            Assert.Equal("renralin.plugins.console.testplugin", oPlugin.License.sModule.ToLower)
            Assert.False(oPlugin.License.bValid)
        End Sub

        <Fact>
        Public Sub PromotionCode_OfAnUnlicensedPlugin_ShowsNoReminder()
            goData.oAppData.bExecSQL("INSERT INTO APP_Licenses (Plugin, License) VALUES ('renralin.plugins.console.TestPlugin', '<license><module>renralin.plugins.console.TestPlugin</module><type>2</type><items><item key=""PromotionCode"">abc1</item></items></license>')")
            Dim oLoader As New PluginLoader
            Assert.True(oLoader.LoadPlugin({}, clsPluginServices.GetInstance(), oLoader.GetLicenses(), msPlugin))

            ' An unsigned licence of type 2 is no valid licence: no reminder, no installation count.
            Assert.False(clsPluginServices.GetInstance().Item("TestPlugin").License.bValid)
            Assert.False(CheckPromotionCodes())
            ' The installation registry entry stays unset, so the lookup returns its "" default.
            Assert.Equal("", gsGetRegistry("System", "Installation", "renralin.plugins.console.TestPlugin", "Installation", ""))
        End Sub

    End Class

End Namespace
