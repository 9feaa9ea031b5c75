Imports System.Collections.Generic
Imports System.Reflection
Imports System.Windows.Forms

Imports IRenraLinForm = renralin.console.plugins.[interface].IRenraLinForm
Imports IGadgetForm = renralin.console.plugins.[interface].IGadgetForm
Imports bravovel.Library

''' <summary>
''' Manages the loading and unloading of Console-exclusive plugins.
''' </summary>
Public Class clsPluginServices
    Implements IEnumerable(Of clsAvailablePlugin)

    ''' <summary>
    ''' Loads a console plugin from the given file and adds it to the plugins collection.
    ''' </summary>
    ''' <param name="filename">Fully qualified path of the available console plugin.</param>
    ''' <param name="license">String containing license data for this plugin.</param>
    ''' <param name="errorlog">Receives any exception raised while loading the plugin.</param>
    ''' <returns>The newly loaded <see cref="clsAvailablePlugin">plugin object</see>, or <c>Nothing</c> if the file is not a console plugin, is already loaded or could not be loaded.</returns>
    ''' <remarks>Only files named <c>renralin.plugins.console.*.dll</c> are accepted, unless <paramref name="special"/> is set.</remarks>
    Public Function LoadPlugin(ByVal filename As String, ByVal license As String, ByVal errorlog As Action(Of Exception), Optional special As Boolean = False) As clsAvailablePlugin
        'Determine whether the file is a console plugin assembly that is not loaded yet.

        If System.IO.File.Exists(filename) AndAlso (special OrElse System.IO.Path.GetFileName(filename) Like "renralin.plugins.console.*.dll") AndAlso Not (_pluginDictionary.ContainsKey(filename.ToLower())) Then
            ' Load failures are written to the Windows Application log and passed to errorlog,
            ' then Nothing is returned. If the file check above fails, the function ends without a
            ' Return and yields Nothing.
            Try
                'Instanciate an available plugin object with the candidate assembly.
                Dim oPlugin As clsAvailablePlugin = Me.GetPluginByPath(filename)

                'Apply the license and register the plugin.
                If oPlugin IsNot Nothing Then
                    ' The licence is set before the plugin is registered, so a plugin is never in
                    ' the collection without it.
                    If license.IsFilled Then oPlugin.SetLicenese(license)
                    ' Keys are lower-cased assembly paths, so file lookups ignore letter case and
                    ' one file is registered at most once.
                    _pluginDictionary.Add(oPlugin.AssemblyPath.ToLower(), oPlugin)
                End If

                'Assign to output value.
                Return oPlugin
            Catch ex As Exception
                'Protect the console MDI container form from load errors - i.e. the plugin file might be corrupted or outdated.
                ' Where there is no Windows event log (Mono), the entry is skipped and the load goes on.
                Try
                    With New System.Diagnostics.EventLog
                        .Source = "Application"
                        .WriteEntry(ex.Message, EventLogEntryType.Error)
                        .Close()
                    End With
                Catch logEx As Exception
                End Try
                ' errorlog is called without a null check, so callers must pass a delegate.
                errorlog.Invoke(ex)
                'Return nothing in case of error.
                Return Nothing
            End Try
        End If
    End Function

    ''' <summary>
    ''' Loads a plugin file whose name does not follow <c>renralin.plugins.console.*.dll</c>, such as <c>renralin.core.dll</c>.
    ''' </summary>
    Public Function LoadPluginSpecial(ByVal filename As String, ByVal license As String, ByVal errorlog As Action(Of Exception)) As clsAvailablePlugin
        Return LoadPlugin(filename, license, errorlog, True)
    End Function

#Region "Collection Access Members"

    ''' <summary>
    ''' A second plugin from an already registered file is ignored without notice.
    ''' </summary>
    Public Sub Add(ByVal Plugin As clsAvailablePlugin)
        If Not (_pluginDictionary.ContainsKey(Plugin.AssemblyPath.ToLower())) Then
            'Add the plugin only if its file is not registered yet.
            _pluginDictionary.Add(Plugin.AssemblyPath.ToLower(), Plugin)
        End If
    End Sub

    ''' <summary>
    ''' Removing a plugin whose file is not registered does nothing.
    ''' </summary>
    Public Sub Remove(ByVal Plugin As clsAvailablePlugin)
        _pluginDictionary.Remove(Plugin.AssemblyPath.ToLower())
    End Sub

    Public Sub Clear()
        _pluginDictionary.Clear()
    End Sub

    ''' <summary>
    ''' Matches the short or namespace-qualified name, ignoring case. For example, "foo" also finds
    ''' "renralin.plugins.console.foo".
    ''' </summary>
    Public Function Contains(ByVal pluginName As String) As Boolean
        Return _pluginDictionary.Values.Any(Function(p) p.Name.ToLower() = pluginName.ToLower() OrElse p.Name.ToLower() = String.Format("{0}.{1}", gsPluginNamespace, pluginName).ToLower())
    End Function

    ''' <summary>
    ''' Compares the wrapper object itself, not its file or name.
    ''' </summary>
    Public Function Contains(ByVal plugin As clsAvailablePlugin) As Boolean
        Return _pluginDictionary.ContainsValue(plugin)
    End Function

    ''' <summary>
    ''' Matches the exact plugin instance; entries that have no instance yet never match.
    ''' </summary>
    Public Function Contains(ByVal plugin As IPlugin) As Boolean
        Return _pluginDictionary.Values.Any(Function(p) p.Plugin IsNot Nothing AndAlso p.Plugin Is plugin)
    End Function

    ''' <summary>
    ''' Only plugins that already hold an instance are counted.
    ''' </summary>
    Public Function ContainsClass(ByVal pluginClassName As String) As Boolean
        Return _pluginDictionary.Values.Any(Function(p) p.Plugin IsNot Nothing AndAlso p.ClassName.ToLower() = pluginClassName.ToLower())
    End Function

    Public Function ContainsFile(ByVal pluginFile As String) As Boolean
        Return _pluginDictionary.ContainsKey(pluginFile.ToLower())
    End Function

    ''' <summary>
    ''' Uses the same name rule as Contains(String) and returns the first match, or Nothing.
    ''' </summary>
    Public ReadOnly Property Item(ByVal pluginName As String) As clsAvailablePlugin
        Get
            Return _pluginDictionary.Values.Where(Function(plugin) plugin IsNot Nothing AndAlso plugin.Name.ToLower() = pluginName.ToLower() OrElse plugin.Name.ToLower() = String.Format("{0}.{1}", gsPluginNamespace, pluginName).ToLower()).FirstOrDefault()
        End Get
    End Property

    Public ReadOnly Property Item(ByVal plugin As IPlugin) As clsAvailablePlugin
        Get
            Dim exactMatch As clsAvailablePlugin = _pluginDictionary.Values.Where(Function(savedPlugin) savedPlugin IsNot Nothing AndAlso savedPlugin.Plugin Is plugin).FirstOrDefault()

            ' The exact instance was found; otherwise the lookup below tries a second match.
            If exactMatch IsNot Nothing Then Return exactMatch

            Return _pluginDictionary.Values.Where(Function(savedPlugin) _
                                                      savedPlugin IsNot Nothing AndAlso savedPlugin.Plugin.ToString() = plugin.ToString()).FirstOrDefault()
        End Get
    End Property

    ''' <summary>
    ''' Default property, so plugins("x") looks up by class name, not by plugin name.
    ''' </summary>
    Default Public ReadOnly Property ItemByClass(ByVal pluginClassName As String) As clsAvailablePlugin
        Get
            Return _pluginDictionary.Values.
            Where(Function(ByVal plugin As clsAvailablePlugin) plugin IsNot Nothing AndAlso plugin.ClassName.ToLower() = pluginClassName.ToLower()).
            FirstOrDefault
        End Get
    End Property

    ''' <summary>
    ''' The default property for a plugin instance, as C# plugins (002's PluginAdapter) index the collection with themselves.
    ''' </summary>
    Default Public ReadOnly Property ItemByClass(ByVal plugin As IPlugin) As clsAvailablePlugin
        Get
            Return Item(plugin)
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing instead of throwing when the file is not registered.
    ''' </summary>
    Public Function GetPluginByFilename(ByVal pluginFile As String) As clsAvailablePlugin
        Return If(_pluginDictionary.ContainsKey(pluginFile.ToLower()), _pluginDictionary.Item(pluginFile.ToLower()), Nothing)
    End Function

#End Region

#Region "Private Plugin Object Loader"
    ''' <summary>
    ''' Loads a suitable plugin object from an <see cref="Assembly">assembly</see> located at the given path.
    ''' </summary>
    ''' <param name="pluginFile">Fully qualified path of the available console plugin.</param>
    ''' <returns>The <see cref="clsAvailablePlugin">plugin object</see> for the first suitable type, or <c>Nothing</c> if the file does not exist or holds no such type.</returns>
    ''' <remarks>This method does not execute the plugin's initialization routines.</remarks>
    ''' <exception cref="BadImageFormatException">Raised when the requested plugin file is not a valid <see cref="Assembly">assembly</see> or it is corrupted.</exception>
    Private Function GetPluginByPath(ByVal pluginFile As String) As clsAvailablePlugin
        ' A temporary domain is created on every call and unloaded below after the type search.
        Dim pluginDomain As AppDomain = AppDomain.CreateDomain("app.box.temp.plugindomain")
        Dim pluginAssembly As Assembly
        Dim targetPlugin As clsAvailablePlugin = Nothing

        If IO.File.Exists(pluginFile) Then
            ' AssemblyName.GetAssemblyName throws BadImageFormatException for files that are not
            ' .NET assemblies. The assembly is then loaded by identity, not by path.
            pluginAssembly = pluginDomain.Load(AssemblyName.GetAssemblyName(pluginFile))
            targetPlugin = Me.GetPluginByAssembly(pluginAssembly)
        End If

        AppDomain.Unload(pluginDomain)

        Return targetPlugin
    End Function

    Private Function GetPluginByAssembly(pluginAssembly As Assembly) As clsAvailablePlugin


        If pluginAssembly Is Nothing Then
            Return Nothing
        End If

        Try
            ' Interfaces count as abstract, so they are excluded. The interface is matched by
            ' name, ignoring case, not by type identity. Only the first matching type is used;
            ' other plugin types in the same assembly are ignored.
            Dim foundPlugin As clsAvailablePlugin = pluginAssembly.GetTypes().Where(Function(type As Type) type.IsPublic). 'assembly exports public types
                                                             Where(Function(type As Type) ((type.Attributes And TypeAttributes.Abstract) <> TypeAttributes.Abstract) AndAlso (type.GetInterface(GetType(IPlugin).Name, True) IsNot Nothing)). 'assembly has types that indeed implement this plugin interface
                                                             Select(Function(type As Type) New clsAvailablePlugin(pluginAssembly.Location, type.FullName)).FirstOrDefault() 'assembly has instances of the interface implementers

            'Returns the Plugin
            Return foundPlugin
        Catch rfl As System.Reflection.ReflectionTypeLoadException
            'In the rare case that a little part of the assembly cannot be deciphered at runtime, this
            'ReflectionTypeLoadException makes easier for the user to track the errant plugin.
            Dim errorMessage As String() =
                    rfl.LoaderExceptions.
                    Select(Function(loadEx) loadEx.Message) _
                    .ToArray()

            ' Every loader message goes on its own line so the user can see which types failed.
            ' The original exception is kept as the inner exception.
            Throw New Exception(String.Join(Environment.NewLine, errorMessage), rfl)
        End Try
    End Function
#End Region

#Region "Collection IEnumerable Members"
    Public Function GetEnumerator() As IEnumerator(Of clsAvailablePlugin) Implements IEnumerable(Of clsAvailablePlugin).GetEnumerator
        Return _pluginDictionary.Values.GetEnumerator()
    End Function

    Public Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
        Return GetEnumerator()
    End Function
#End Region

    ''' <summary>
    ''' Initialises all plugins; each step is shown in the splash log and written to the log.
    ''' </summary>
    Public Sub Initialize(splashlog As Action(Of String), log As Action(Of String), errorlog As Action(Of Exception))
        Initialize(Sub(text As String)
                       splashlog.Invoke(text)
                       log.Invoke(text)
                   End Sub, errorlog)
    End Sub

    Public Sub Initialize(log As Action(Of String), errorlog As Action(Of Exception))
        Dim plugin As clsAvailablePlugin

        ' A copy is walked, so a failed plugin can be removed from the collection inside the loop.
        For Each targetPlugin In _pluginDictionary.ToList()
            plugin = targetPlugin.Value

            ' A registered key without a plugin object is reported, not initialised.
            If plugin Is Nothing Then
                errorlog.Invoke(New Exception("Plugin nicht gefunden: " & targetPlugin.Key))
            Else
                log.Invoke("Initialisiere: " & plugin.ClassName)
                Try
                    ' A plugin that throws here stays registered and is only flagged below.
                    plugin.Initialize()
                Catch initEx As Exception
                    errorlog.Invoke(initEx)

                    MessageBox.Show(String.Format("Das Plugin '{0}' konnte nicht korrekt initialisiert werden. Die Funktionen dieses Plugins stehen daher nicht zur Verfügung!{1}{1}{2}",
                                                  plugin.ClassName,
                                                  vbCrLf,
                                                  initEx.Message
                                              ),
                                    "Plugins laden",
                                    MessageBoxButtons.OK,
                                    MessageBoxIcon.Error
                                )

                    plugin.HasThrownException = True
                End Try

                ' A negative InitCode is what removes the plugin from the collection.
                If plugin.InitCode < 0 Then
                    MessageBox.Show(String.Format("Das Plugin '{0}' konnte nicht korrekt initialisiert werden. Die Funktionen dieses Plugins stehen daher nicht zur Verfügung!",
                                              plugin.ClassName
                                          ),
                                "Plugins laden",
                                 MessageBoxButtons.OK,
                                 MessageBoxIcon.Error
                            )

                    Me.Remove(plugin)
                End If
            End If
        Next
    End Sub

#Region "Fields and Properties"

    Private Shared _singletonInstance As clsPluginServices

    Private _pluginDictionary As Dictionary(Of String, clsAvailablePlugin)

#End Region

#Region "Singleton Instance Definition"
    ''' <summary>
    ''' Creates or gets an instance of the <see cref="clsPluginServices" />.
    ''' </summary>
    Public Shared Function GetInstance() As clsPluginServices
        ' Created on the first call and then reused, because nothing resets the field.
        If _singletonInstance Is Nothing Then
            _singletonInstance = New clsPluginServices()
        End If

        Return _singletonInstance
    End Function

    ''' <summary>
    ''' Private, so GetInstance is the only way to obtain the collection.
    ''' </summary>
    Private Sub New()
        _pluginDictionary = New Dictionary(Of String, clsAvailablePlugin)
    End Sub
#End Region
End Class
