Imports System.IO
Imports renralin.console.plugins.interface
Imports renralin.console.shared
Imports renralin.framework
Imports Xunit

Namespace ConsoleShared

    ''' <summary>A plugin's menu read from the plugin and from the database, and a broadcast message.</summary>
    Public Class MenuTests
        Private ReadOnly msPlugin As String = PluginServicesTests.TestPluginFile
        Private ReadOnly moPlugin As clsAvailablePlugin

        Public Sub New()
            Prepare()
            clsPluginServices.GetInstance().Clear()
            ' Every test starts with the test plugin freshly loaded into an emptied registry and
            ' uses this same plugin object.
            moPlugin = clsPluginServices.GetInstance().LoadPlugin(msPlugin, "", Nothing)
        End Sub

        <Fact>
        Public Sub Menu_FromThePluginAndFromTheDatabase()
            ' Registering writes the plugin's menu to the database, which LoadFromDataBase then
            ' reads back.
            Assert.True(New PluginRegistrator().RegisterPlugin(moPlugin, Nothing).Successful)
            Dim oFromDatabase As New clsNavigationMenu
            oFromDatabase.LoadFromDataBase(moPlugin)

            ' The menu built from the plugin and the menu read from the database must agree: one
            ' section with one open entry, whose command refers back to the very same plugin
            ' object.
            For Each oMenu In {clsNavigationMenu.GetFromPlugin(moPlugin), oFromDatabase}
                Dim oOpen = oMenu.Sections.Single().MenuItems.Single().MenuItems.Single()
                Assert.Equal({"Test\Open", "Öffnen", "Open", "frmTest"}, {oOpen.Path, oOpen.Text, oOpen.Command.CommandKey, oOpen.Command.FormKey})
                Assert.Same(moPlugin, CType(oOpen.Command, clsNavigationCommand).Plugin)
            Next
        End Sub

        <Fact>
        Public Sub Broadcast_AnsweredByAPlugin()
            Dim bHandled As Boolean

            ' The plugin answers abx.VersionText and sets bHandled. An unknown message returns
            ' Nothing and clears bHandled.
            Assert.Equal("Test 2.0", BroadcastMessage(moPlugin, "abx.VersionText", Nothing, bHandled))
            Assert.True(bHandled)
            Assert.Null(BroadcastMessage(moPlugin, "abx.Unbekannt", Nothing, bHandled))
            Assert.False(bHandled)
        End Sub

    End Class

End Namespace
