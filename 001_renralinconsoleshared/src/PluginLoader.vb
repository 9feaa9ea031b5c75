' Loads plugin assemblies from the executable's folder into the shared clsPluginServices instance
' and then initializes them. Load first clears the service. It then loads renralin.core.dll
' through the special path. Next it loads each renralin.plugins.console.*.dll with its license
' from APP_Licenses, and finally calls Initialize on the service. Progress text goes to the
' caller's splashlog, and details and errors go to LogProvider.
Imports renralin.console.plugins.[interface]
Imports renralin.framework
Imports bravovel.globals.shared.Database
Imports System.Runtime.InteropServices.Marshal

Public Class PluginLoader
  Implements IPluginLoader

  Public Sub Load(splashlog As Action(Of String)) Implements IPluginLoader.Load
    ClearLoadedPlugins()

    Dim sAddonPlugins As New List(Of String)

    ' The exclusion list is empty here, so the only files skipped as duplicates are those the
    ' plugin service already holds.
    LoadPluginsFromFileSystem(splashlog, sAddonPlugins.ToArray())

    InitializePlugins(splashlog)
  End Sub


  Private Shared Sub ClearLoadedPlugins()
    clsPluginServices.GetInstance().Clear()
  End Sub

  Private Function LoadPluginsFromFileSystem(splashlog As Action(Of String), ParamArray processedPluginFiles As String()) As IEnumerable(Of String)
    Dim oPluginSvc = clsPluginServices.GetInstance()
    Dim loadedPlugins = New List(Of String)()

    ' Core goes through the special loader with a Nothing license table, so it gets an empty
    ' license string.
    If LoadPlugin(processedPluginFiles, oPluginSvc, Nothing, IO.Path.Combine(IO.Path.GetDirectoryName(Application.ExecutablePath), "renralin.core.dll"), True) Then
      splashlog.Invoke("Lade renralin.core")
      loadedPlugins.Add(IO.Path.Combine(IO.Path.GetDirectoryName(Application.ExecutablePath), "renralin.core.dll").ToLower())
    End If

    Dim licenses = GetLicenses()
    Const PluginFilePattern As String = "renralin.plugins.console.*.dll"
    For Each sFile In IO.Directory.GetFiles(IO.Path.GetDirectoryName(Application.ExecutablePath), PluginFilePattern)
      splashlog.Invoke("Lade " + IO.Path.GetFileNameWithoutExtension(sFile))
      If LoadPlugin(processedPluginFiles, oPluginSvc, licenses, sFile) Then loadedPlugins.Add(sFile.ToLower())
    Next

    Return loadedPlugins
  End Function

  ''' <summary>
  ''' Maps each lowercased plugin name to its license text. When several rows share a name, even
  ''' differing only in case, the first row read is kept and later ones are ignored.
  ''' </summary>
  Public Function GetLicenses() As Dictionary(Of String, String)
    Dim result = New Dictionary(Of String, String)()

    Using dtLicenses = goData.oAppData.oGetQueryData(String.Format("SELECT L.Plugin, L.License FROM {0} AS L", "APP_Licenses"))
      For Each row As DataRow In dtLicenses.AsEnumerable()
        Dim license = row.Field(Of String)("License")
        Dim plugin = row.Field(Of String)("Plugin")
        If Not result.ContainsKey(plugin.ToLower()) Then
          result.Add(plugin.ToLower(), license)
        End If
      Next
    End Using

    Return result
  End Function

  ''' <summary>
  ''' Returns True only when the file exists, its lowercased path is not in processedPluginFiles,
  ''' the service does not already hold it, and the service returns a plugin. Every other case,
  ''' including any exception, ends with False.
  ''' </summary>
  Public Function LoadPlugin(processedPluginFiles As String(), pluginService As clsPluginServices, licenses As Dictionary(Of String, String), sFile As String, Optional special As Boolean = False) As Boolean
    If Not String.IsNullOrWhiteSpace(sFile) AndAlso IO.File.Exists(sFile) AndAlso Not processedPluginFiles.Contains(sFile.ToLower()) AndAlso Not pluginService.ContainsFile(sFile) Then
      Try
        Dim sPluginName = IO.Path.GetFileNameWithoutExtension(sFile)
        Dim sSql = String.Format("SELECT L.License FROM {0} AS L WHERE L.Plugin = {1}", "APP_Licenses", gsSQLString(sPluginName))
        Dim sLog As String = "Lade Plugin : " & sFile
        Dim f = New IO.FileInfo(sFile)
        Dim fvi = FileVersionInfo.GetVersionInfo(sFile)
        sLog &= Environment.NewLine & "   Datum:          " & f.CreationTime.ToString()
        sLog &= Environment.NewLine & "   Version:        " & fvi.FileVersion
        ' The Finally writes the collected log even when GetAssemblyName throws. The exception
        ' then reaches the outer Catch, which logs it and returns False.
        Try
          Dim oAssem = System.Reflection.AssemblyName.GetAssemblyName(sFile)
          sLog &= Environment.NewLine & "   Assmeblyversion:" & oAssem.Version.ToString()
        Finally
          LogProvider.Info(sLog)
        End Try

        Dim license = String.Empty
        ' The lookup key is the file name without extension, lowercased, which matches the keys
        ' GetLicenses builds. For example, renralin.plugins.console.Foo.dll looks up
        ' renralin.plugins.console.foo.
        If (licenses IsNot Nothing AndAlso licenses.ContainsKey(sPluginName.ToLower())) Then license = licenses(sPluginName.ToLower())

        Dim oNew As clsAvailablePlugin
        If special Then
          oNew = pluginService.LoadPluginSpecial(sFile, license, AddressOf LogProvider.Error)
        Else
          oNew = pluginService.LoadPlugin(sFile, license, AddressOf LogProvider.Error)
        End If
        If oNew Is Nothing Then Return False

        oNew.MustInitialize = True
        Return True

      Catch ex As Exception
        LogProvider.Error(ex)
        Return False
      End Try
    Else

    End If
  End Function

  Private Shared Sub InitializePlugins(splashlog As Action(Of String))
    splashlog.Invoke("Inititalisiere Plug-Ins")

    Dim oPluginSvc = clsPluginServices.GetInstance()
    oPluginSvc.Initialize(splashlog, AddressOf LogProvider.Debug, AddressOf LogProvider.Error)
  End Sub

End Class
