Imports System.IO
Imports System.Windows.Forms
Imports renralin.console.plugins.interface
Imports Xunit

Namespace Global.renralin.plugins.console.Failing
    ''' <summary>A plugin whose initialisation fails with a negative code.</summary>
    Public Class Plugin
        Inherits clsPluginAdapter

        Public Overrides Function glInitialize() As Long
            ' A negative code makes Initialize remove this plugin from the services.
            Return -3
        End Function
        Public Overrides Function goGetMenuItems() As String()
            ' The other overrides only satisfy the adapter; the tests use this plugin for its
            ' failing initialisation.
            Return Nothing
        End Function
        Public Overrides Function goGetForm(Key As String) As Form
            Return Nothing
        End Function
        Public Overrides Function gbHasSettingsDialog() As Boolean
            Return False
        End Function
        Public Overrides Function gbHasUserSettingsDialog() As Boolean
            Return False
        End Function
    End Class
End Namespace

''' <summary>Part 004: loading, initialising, licensing and messaging console plugins.</summary>
Public Class PluginServicesTests
    ''' <summary>
    ''' The test plugin, built outside the program's folder bin/ (into PluginsInterface/TestPlugin/bin), and
    ''' loaded beforehand: the console finds its plugins' assemblies by name in its own folder.
    ''' </summary>
    Friend Shared ReadOnly TestPluginFile As String = Reflection.Assembly.LoadFrom(Path.Combine(Path.GetDirectoryName(Path.GetDirectoryName(GetType(PluginServicesTests).Assembly.Location)), "tests", "vb", "PluginsInterface", "TestPlugin", "bin", "renralin.plugins.console.TestPlugin.dll")).Location
    ''' <summary>
    ''' The test plugin was loaded once by the shared field above; every test loads it again from
    ''' that path.
    ''' </summary>
    Private ReadOnly msFile As String = TestPluginFile
    ''' <summary>
    ''' GetInstance returns one shared object, so the constructor clears it and no plugin is left
    ''' over from another test.
    ''' </summary>
    Private ReadOnly moServices As clsPluginServices = clsPluginServices.GetInstance()
    ''' <summary>
    ''' Collects the exceptions passed to the error callback; tests assert it is empty.
    ''' </summary>
    Private ReadOnly moErrors As New List(Of Exception)

    Public Sub New()
        moServices.Clear()
    End Sub

    Private Function mLoad(license As String) As clsAvailablePlugin
        Return moServices.LoadPlugin(msFile, license, AddressOf moErrors.Add)
    End Function

    <Fact>
    Public Sub LoadPlugin_FindsThePluginTypeByFileName()
        Dim oPlugin As clsAvailablePlugin = mLoad("")

        ' The class name is the file name without .dll followed by ".Plugin"; Name is that file
        ' name, and Version comes from the assembly.
        Assert.Equal("renralin.plugins.console.TestPlugin.Plugin", oPlugin.ClassName)
        Assert.Equal("renralin.plugins.console.TestPlugin", oPlugin.Name)
        Assert.Equal("1.2.3.4", oPlugin.Version)
        Assert.True(moServices.ContainsFile(msFile))
        ' The services list the plugin under the last segment of its name.
        Assert.Same(oPlugin, moServices.Item("TestPlugin"))
        ' Other file names are only loaded through LoadPluginSpecial.
        Dim sOther As String = GetType(PluginServicesTests).Assembly.Location
        Assert.Null(moServices.LoadPlugin(sOther, "", AddressOf moErrors.Add))
        ' LoadPluginSpecial finds the Failing plugin declared at the top of this file in the test
        ' assembly.
        Assert.Equal("renralin.plugins.console.Failing.Plugin", moServices.LoadPluginSpecial(sOther, "", AddressOf moErrors.Add).ClassName)
        Assert.Empty(moErrors)
    End Sub

    <Fact>
    Public Sub GoMessage_AnswersEachAbxMessage()
        Dim oPlugin As IPlugin = mLoad("").Plugin
        Dim bHandled As Boolean
        ' bHandled is reset before each message and asserted afterwards; the message text labels
        ' the assertion that fails.
        Dim mAsk = Function(message As String, param As Object) As Object
                       bHandled = False
                       Dim oAnswer As Object = oPlugin.goMessage("test", message, param, bHandled)
                       Assert.True(bHandled, message)
                       Return oAnswer
                   End Function

        Assert.Equal("TestPlugin", mAsk("abx.DisplayText", ""))
        ' The message name in upper case is still answered, so names are matched without regard to
        ' case.
        Assert.Equal("Test 2.0", mAsk("ABX.VersionText", ""))
        ' abx.Initialize returns glInitialize's value as a Long.
        Assert.Equal(7L, mAsk("abx.Initialize", ""))
        Assert.Equal(True, mAsk("abx.LicenceRequired", ""))
        ' The test plugin does not override this answer, so it comes from clsPluginAdapter, as do
        ' GetExtensions, CheckDatabase and Entry.
        Assert.Equal(2, mAsk("abx.LicenceVersionLength", ""))
        Assert.Null(mAsk("abx.Entry", "Open"))
        Assert.Equal({}, CType(mAsk("abx.GetExtensions", ""), String()))
        Assert.Equal({"TestGadget"}, CType(mAsk("abx.GetGadgets", ""), String()))
        Assert.Equal("frmTest", CType(mAsk("abx.GetForm", "frmTest"), Form).Name)
        Assert.Null(mAsk("abx.GetForm", "unknown"))
        Assert.Equal(False, mAsk("abx.OpenFormMultiple", "frmTest"))
        Assert.Equal("Section:=Test;Path:=Test\Open;Command:=Open;Form:=frmTest;Text:=Öffnen", CType(mAsk("abx.GetMenuItems", ""), String())(0))
        Assert.Equal(True, mAsk("abx.HasSettingsDialog", ""))
        Assert.Equal(False, mAsk("abx.HasUserSettingsDialog", ""))
        Assert.Equal(True, mAsk("abx.CheckDatabase", ""))
        Assert.Equal("Wert von Farbe", mAsk("abx.GetProperty", "Farbe"))

        ' An unknown message returns Nothing and leaves bHandled False.
        Assert.Null(oPlugin.goMessage("test", "abx.Unknown", "", bHandled))
        Assert.False(bHandled)
        For Each sMessage As String In {"abx.Entry", "abx.GetForm", "abx.OpenFormMultiple", "abx.GetProperty"}
            ' These messages take a key; an Integer instead of a String throws ArgumentException.
            Assert.Throws(Of ArgumentException)(Function() oPlugin.goMessage("test", sMessage, 1, bHandled))
        Next
    End Sub

    <Fact>
    Public Sub Initialize_RemovesOnlyThePluginWithANegativeCode()
        ' Built straight from the type in this assembly, without loading a file.
        Dim oFailing As New clsAvailablePlugin(GetType(Global.renralin.plugins.console.Failing.Plugin).Assembly, GetType(Global.renralin.plugins.console.Failing.Plugin).FullName)
        Dim oSplash As New List(Of String), oLog As New List(Of String)

        ' Added before the good plugin, so it is initialised first, as the splash texts below
        ' show.
        moServices.Add(oFailing)
        Dim oGood As clsAvailablePlugin = mLoad("")
        ' Closes any modal form shown while Initialize runs, so the test does not wait for input.
        Using New DialogCloser()
            moServices.Initialize(AddressOf oSplash.Add, AddressOf oLog.Add, AddressOf moErrors.Add)
        End Using

        ' Only the plugin with the negative code is removed; the good one stays.
        Assert.Equal({oGood}, moServices.ToArray())
        Assert.Equal(7L, oGood.InitCode)
        Assert.True(oGood.Loaded)
        ' The failing plugin keeps its code after removal, so it can still be read.
        Assert.Equal(-3L, oFailing.InitCode)
        ' One "Initialisiere:" text per plugin in list order, the failing one included, sent to
        ' the splash and the log alike.
        Assert.Equal({"Initialisiere: renralin.plugins.console.Failing.Plugin", "Initialisiere: renralin.plugins.console.TestPlugin.Plugin"}, oSplash)
        Assert.Equal(oSplash, oLog)
        Assert.Empty(moErrors)
    End Sub

    <Fact>
    Public Sub SetLicense_KeepsOnlyTheLicenceOfItsOwnModule()
        ' The module is written in lower case yet is matched to the plugin; being unsigned, the
        ' licence is not valid, but its fields are read.
        Dim oOwn As clsAvailablePlugin = mLoad("<license><module>renralin.plugins.console.testplugin</module><clients>3</clients></license>")
        Assert.Equal(3L, oOwn.License.lClientLizenzen)
        Assert.False(oOwn.License.bValid)

        ' Emptied so the same file is loaded again with the other licence.
        moServices.Clear()
        ' A licence for another module is not kept at all.
        Assert.Null(mLoad("<license><module>renralin.plugins.console.other</module></license>").License)
    End Sub

    <Fact>
    Public Sub Message_IsRoutedToTheNamedPlugin()
        Dim oFailing As New clsAvailablePlugin(GetType(Global.renralin.plugins.console.Failing.Plugin).Assembly, GetType(Global.renralin.plugins.console.Failing.Plugin).FullName)
        moServices.Add(oFailing)
        mLoad("")
        Dim oAnswers As New List(Of Object)

        For Each oPlugin As clsAvailablePlugin In moServices
            Dim bHandled As Boolean = False
            ' Every plugin gets the message, but only the one named "TestPlugin" handles it.
            Dim oAnswer As Object = oPlugin.Message("renralin.console", "TestPlugin", "abx.GetProperty", "Farbe", bHandled)
            If bHandled Then oAnswers.Add(oAnswer)
        Next

        Assert.Equal({"Wert von Farbe"}, oAnswers)
        ' The Failing plugin was added but never initialised, so it stays not loaded.
        Assert.False(oFailing.Loaded)
    End Sub
End Class

''' <summary>Closes the message boxes that the code under test shows, while it is in use.</summary>
Friend Class DialogCloser
    Implements IDisposable
    ''' <summary>
    ''' A Windows Forms timer, enabled at once; its ticks run on the UI thread, for example inside
    ''' the message loop of a modal dialog.
    ''' </summary>
    Private ReadOnly moTimer As New Timer With {.Interval = 100, .Enabled = True}

    Public Sub New()
        AddHandler moTimer.Tick, Sub()
                                     ' The list is copied first because closing a form changes
                                     ' OpenForms while it is enumerated.
                                     For Each oForm As Form In Application.OpenForms.Cast(Of Form).ToList()
                                         If oForm.Modal Then oForm.Close()
                                     Next
                                 End Sub
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Disposing the timer stops the ticks, so later tests can show dialogs again.
        moTimer.Dispose()
    End Sub
End Class
