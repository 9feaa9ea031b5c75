Imports renralin.framework.license
Imports bravovel.globals.shared.Misc.mdlGlobalIO
Imports bravovel.globals.shared.Misc.GlobalMisc
Imports System.IO
Imports System.Reflection
Imports System.Linq

''' <summary>
''' This wraps one plugin class in an assembly file. The assembly is loaded, and the plugin created
''' and initialized, only on first use of Plugin, DisplayName, Extensions, Gadgets or Message.
''' </summary>
Public Class clsAvailablePlugin

    ''' <summary>
    ''' Employed to reference the plugin's DLL if it should not be loaded in another AppDomain (private references to root AppDomain).
    ''' </summary>
    Private _dll As Assembly

    Private _displayName As String
    Private _assemblyPath As String
    Private _className As String
    Private _plugin As IPlugin
    Private _initCode As Long
    Private _license As clsLicense
    Private _loaded As Boolean
    Private _extensions As List(Of String)
    Private _gadgets As List(Of String)

    'As of Release 2016.4
    Public Property MustInitialize As Boolean

    Private _gadgetsLoaded As Boolean


    ''' <summary>
    ''' This compares the raw fields, so no plugin is loaded. Because DisplayName fills _displayName
    ''' lazily, two entries for the same class can compare unequal until both have been read.
    ''' </summary>
    Public Overrides Function Equals(obj As Object) As Boolean

        If obj Is Nothing OrElse TypeOf obj IsNot clsAvailablePlugin Then
            Return False
        Else
            With DirectCast(obj, clsAvailablePlugin)
                Return (._displayName = _displayName) AndAlso (._className = _className)
            End With
        End If

    End Function

    ''' <summary>
    ''' Empfohlene Initialisierung: Erzeugt die Instanz und lädt sie bei Verwendung neu.
    ''' </summary>
    Public Sub New(ass As Assembly, className As String)

        ' The chained constructor resets _dll to Nothing, so the given assembly has to be stored
        ' afterwards. The stored assembly also means oAssembly never calls LoadFrom for this
        ' instance.
        Me.New(ass.Location, className, "", "", New List(Of String), New List(Of String))

        _dll = ass

    End Sub

    Public Sub New(ass As String, className As String)

        Me.New(ass, className, String.Empty, String.Empty, New List(Of String), New List(Of String))

    End Sub

    Public Sub New(assembly As String, className As String, displayName As String, license As String, extensions As List(Of String), gadgets As List(Of String))
        _assemblyPath = assembly
        _className = className
        _displayName = displayName
        _plugin = Nothing
        _initCode = Nothing
        _license = Nothing
        _dll = Nothing
        ' This is the backing field of the auto-property RequireLicenseCheck. VB matches the name
        ' case-insensitively.
        _requireLicenseCheck = True

        _loaded = False 'Das laden erfolgt mit dieser Einstellung erst beim Abrufen des Assemblies.

        ' Both short constructors pass an empty licence string.
        If license.IsFilled Then
            _license = New clsLicense(license, mdlPublicKey.sXmlPublicKey)
        End If
        _extensions = extensions
        _gadgets = gadgets
    End Sub

    Public ReadOnly Property AssemblyPath As String
        Get
            Return _assemblyPath
        End Get
    End Property

    ''' <summary>
    ''' Gibt den Dateinamen der Plugin-DLL aus.
    ''' </summary>
    Public ReadOnly Property FileName As String
        Get
            Return Path.GetFileName(AssemblyPath)
        End Get
    End Property

    ''' <summary>
    ''' Gibt den Klassenname der Plugin-DLL aus.
    ''' </summary>
    Public ReadOnly Property ClassName As String
        Get
            Return _className
        End Get
    End Property

    ''' <summary>
    ''' Gibt den Anzeigenamen des Plugins zurück.
    ''' </summary>
    Public ReadOnly Property DisplayName As String
        Get
            Dim bHandled As Boolean

            ' Reading the display name may load and initialize the plugin. The first load failure
            ' surfaces here as PluginLoadException.
            If Not HasThrownException AndAlso _plugin Is Nothing Then InitializePlugin()

            If _displayName.IsEmpty AndAlso _plugin IsNot Nothing Then
                _displayName = Nz(_plugin.goMessage("renralin.console", "abx.DisplayText", "", bHandled), "")
                If String.IsNullOrEmpty(_displayName) Then _displayName = Name
            ElseIf _displayName.IsEmpty Then 'Der Anzeigename wird nur ermittelt, wenn noch keiner vorhanden ist.
                ' Without a plugin the name comes from the file. For example,
                ' "renralin.plugins.console.crm.dll" gives "crm". Once filled, the value is kept and
                ' never asked for again.
                _displayName = FileName.Replace("renralin.plugins.console.", "").Replace(".dll", "")
            End If

            Return _displayName

        End Get
    End Property

    ''' <summary>
    ''' Der vollqualifizierte Name des Plugins.
    ''' </summary>
    Public ReadOnly Property Name As String

        Get
            Dim sName As String

            ' ClassName must contain a dot, otherwise Substring(0, -1) throws. For example,
            ' "renralin.plugins.console.crm.forms.Main" gives "renralin.plugins.console.crm".
            sName = _className.Substring(0, _className.LastIndexOf("."))

            If sName.ToLower.StartsWith("renralin.plugins.console".ToLower) Then
                sName = sName.Substring("renralin.plugins.console".Length + 1)
                If sName.Contains(".") Then sName = sName.Substring(0, sName.IndexOf("."))
                sName = "renralin.plugins.console." + sName
            End If

            Name = sName

        End Get

    End Property

    Public ReadOnly Property Plugin As IPlugin
        Get
            InitializePlugin()

            Return _plugin
        End Get
    End Property

    Public ReadOnly Property InitCode As Long
        Get
            Return _initCode
        End Get
    End Property

    Public ReadOnly Property License As clsLicense
        Get
            Return _license
        End Get
    End Property

    Friend Sub SetLicenese(license As String)
        ' An empty licence string leaves the current licence unchanged.
        If license.IsEmpty Then Return

        _license = New clsLicense(license, mdlPublicKey.sXmlPublicKey)

        ' The licence is kept only when its module matches this plugin's Name (ignoring case);
        ' otherwise no licence is attached.
        If _license.sModule.ToLower <> Name.ToLower Then _license = Nothing
    End Sub

    Public ReadOnly Property Version As String
        Get

            Return gsGetFileVersion(_assemblyPath)

        End Get
    End Property

    Public ReadOnly Property Extensions As String()
        Get
            Dim bHandled As Boolean

            ' Each read asks the plugin again and replaces the list. An unhandled or Nothing
            ' answer leaves an empty list.
            If _extensions IsNot Nothing Then
                Dim oReturn As Object = If(Plugin Is Nothing, Nothing, Plugin.goMessage("renralin.console", "abx.GetExtensions", "", bHandled))

                If oReturn IsNot Nothing AndAlso bHandled Then
                    _extensions = DirectCast(oReturn, IEnumerable(Of String)).ToList
                Else
                    _extensions = New List(Of String)
                End If
            End If

            Return _extensions.ToArray

        End Get
    End Property

    Public ReadOnly Property Gadgets As String()
        Get
            ' An empty list is only a reason to ask the plugin while no request has been made yet.
            If _gadgets Is Nothing OrElse (Not _gadgetsLoaded AndAlso _gadgets.Count = 0) Then
                _gadgets = GetGadgets().ToList
            End If

            Return _gadgets.ToArray
        End Get
    End Property

    Private Function GetGadgets() As IEnumerable(Of String)
        Dim bHandled As Boolean

        ' This is set before asking, so a plugin without gadgets is not asked again on every read.
        _gadgetsLoaded = True

        Dim oReturn As Object = If(Plugin Is Nothing, Nothing, Plugin.goMessage("renralin.console", "abx.GetGadgets", "", bHandled))

        ' Only results whose runtime type implements IEnumerable(Of String) are accepted, such as
        ' String(). Anything else yields an empty list.
        If oReturn Is Nothing OrElse bHandled = False OrElse (oReturn.GetType.GetInterfaces.Contains(GetType(IEnumerable(Of String))) = False) Then
            Return New List(Of String)
        Else
            Return CType(oReturn, IEnumerable(Of String))
        End If
    End Function

    ''' <summary>
    ''' Gibt die Plugin-DLL in Form eines Assembly-Objektes zurück.
    ''' </summary>
    ''' <returns>Die Plugin-DLL in Form eines Assembly-Objektes.</returns>
    Public ReadOnly Property oAssembly() As Assembly
        Get
            If _dll Is Nothing Then
                ' The assembly goes into the current AppDomain via LoadFrom and is cached after
                ' the first load.
                If Not File.Exists(_assemblyPath) Then Throw New FileNotFoundException(String.Format("Assembly-Datei {0} nicht gefunden!", _assemblyPath), _assemblyPath)

                _dll = Assembly.LoadFrom(_assemblyPath)
            End If

            Return _dll
        End Get
    End Property

    Public Property RequireLicenseCheck As Boolean

    Public ReadOnly Property Loaded As Boolean
        Get
            Return _loaded
        End Get
    End Property

    ''' <summary>
    ''' Führt den Einsprungpunkt aus, der definiert wird, sobald das Plugin verwendet wird.
    ''' </summary>
    Public Sub Initialize()
        InitializePlugin()   'Initialisiert das Plugin.

    End Sub

    ''' <summary>
    ''' Versendet eine Nachricht an ein Plugin.
    ''' </summary>
    ''' <param name="sender">Das Plugin, das die Nachricht versendet.</param>
    ''' <param name="recipient">Das Plugin, das die Nachricht empfangen soll.</param>
    ''' <param name="messageStr">Der Name der Nachricht.</param>
    ''' <param name="paramStr">Zusätzliche Informationen für die Nachricht.</param>
    ''' <param name="handled">Bei Übergabe gibt die Variable True zurück, wenn die Nachricht verarbeitet wurde, andernfalls False. Wird die Nachricht an mehrere IPlugin-Objekte übergeben, so wird das Feld noch vor dem Versenden auf False zurückgesetzt.</param>
    ''' <returns>Jedes Pluginausgabe; Nothing, wenn das Plugin die Funktion oder eine angegebene Funktion nicht unterstützt. Unterstützt das Plugin die angegebene Funktion, lautet die Rückgabe True.</returns>
    Public Function Message(sender As clsAvailablePlugin, recipient As clsAvailablePlugin, messageStr As String, paramStr As String, ByRef handled As Boolean) As Object
        Return Message(sender.Name, recipient.Name, messageStr, CType(paramStr, Object), handled)
    End Function

    ''' <summary>
    ''' Versendet eine Nachricht an ein Plugin.
    ''' </summary>
    ''' <param name="sender">Das ausstellende Plugin.</param>
    ''' <param name="recipient">Das empfangende Plugin.</param>
    ''' <param name="messageStr">Der Name der Nachricht.</param>
    ''' <param name="paramStr">Zusätzliche Informationen für die Nachricht.</param>
    ''' <param name="handled">Bei Übergabe gibt die Variable True zurück, wenn die Nachricht verarbeitet wurde, andernfalls False. Wird die Nachricht an mehrere IPlugin-Objekte übergeben, so wird das Feld noch vor dem Versenden auf False zurückgesetzt.</param>
    ''' <returns>Jedes Pluginausgabe; Nothing, wenn das Plugin die Funktion oder eine angegebene Funktion nicht unterstützt. Unterstützt das Plugin die angegebene Funktion, lautet die Rückgabe True.</returns>
    Public Function Message(sender As String, recipient As String, messageStr As String, paramStr As String, ByRef handled As Boolean) As Object
        ' The cast to Object selects the Object overload. Without it, this call would bind to this
        ' same overload and recurse.
        Return Message(sender, recipient, messageStr, CType(paramStr, Object), handled)
    End Function
    ''' <summary>
    ''' Versendet eine Nachricht an ein Plugin.
    ''' </summary>
    ''' <param name="sender">Das ausstellende Plugin.</param>
    ''' <param name="recipient">Das empfangende Plugin.</param>
    ''' <param name="messageStr">Der Name der Nachricht.</param>
    ''' <param name="params">Die zeichenkettenorientierten Parameter, die z.B. mehrere Informationen übertragen.</param>
    ''' <param name="handled">Bei Übergabe gibt die Variable True zurück, wenn die Nachricht verarbeitet wurde, andernfalls False. Wird die Nachricht an mehrere IPlugin-Objekte 
    ''' übergeben, so wird das Feld noch vor dem Versenden auf False zurückgesetzt.</param>
    ''' <returns>Jedes Pluginausgabe; Nothing, wenn das Plugin die Funktion oder eine angegebene Funktion nicht unterstützt. Unterstützt das Plugin die angegebene Funktion, lautet die Rückgabe True.</returns>
    Public Function Message(sender As clsAvailablePlugin, recipient As clsAvailablePlugin, messageStr As String, params() As Object, ByRef handled As Boolean) As Object
        Return Message(sender.Name, recipient.Name, messageStr, params, handled)
    End Function

    ''' <summary>
    ''' Versendet eine Nachricht an ein Plugin.
    ''' </summary>
    ''' <param name="sender">Das ausstellende Plugin.</param>
    ''' <param name="recipient">Das empfangende Plugin.</param>
    ''' <param name="messageStr">Der Name der Nachricht.</param>
    ''' <param name="params">Die zeichenkettenorientierten Parameter, die z.B. mehrere Informationen übertragen.</param>
    ''' <param name="handled">Bei Übergabe gibt die Variable True zurück, wenn die Nachricht verarbeitet wurde, andernfalls False. Wird die Nachricht an mehrere IPlugin-Objekte 
    ''' übergeben, so wird das Feld noch vor dem Versenden auf False zurückgesetzt.</param>
    ''' <returns>Jedes Pluginausgabe; Nothing, wenn das Plugin die Funktion oder eine angegebene Funktion nicht unterstützt. Unterstützt das Plugin die angegebene Funktion, lautet die Rückgabe True.</returns>
    Public Function Message(sender As String, recipient As String, messageStr As String, params() As Object, ByRef handled As Boolean) As Object
        ' The cast to Object selects the Object overload. Without it, this call would bind to this
        ' same overload and recurse.
        Return Message(sender, recipient, messageStr, CType(params, Object), handled)
    End Function

    ''' <summary>
    ''' Versendet eine Nachricht an ein Plugin.
    ''' </summary>
    ''' <param name="sender">Das ausstellende Plugin.</param>
    ''' <param name="recipient">Das empfangende Plugin.</param>
    ''' <param name="messageStr">Der Name der Nachricht.</param>
    ''' <param name="param">Der zeichenkettenorientierte Parameter, der z.B. mehrere Information übertragen kann.</param>
    ''' <param name="handled">Bei Übergabe gibt die Variable True zurück, wenn die Nachricht verarbeitet wurde, andernfalls False. Wird die Nachricht an mehrere IPlugin-Objekte 
    ''' übergeben, so wird das Feld noch vor dem Versenden auf False zurückgesetzt.</param>
    ''' <returns>Jedes Pluginausgabe; Nothing, wenn das Plugin die Funktion oder eine angegebene Funktion nicht unterstützt. Unterstützt das Plugin die angegebene Funktion, lautet die Rückgabe True.</returns>
    Public Function Message(sender As clsAvailablePlugin, recipient As clsAvailablePlugin, messageStr As String, param As Object, ByRef handled As Boolean) As Object
        Return Message(sender.Name, recipient.Name, messageStr, param, handled)
    End Function
    ''' <summary>
    ''' Versendet eine Nachricht an ein Plugin.
    ''' </summary>
    ''' <param name="sender">Das ausstellende Plugin.</param>
    ''' <param name="recipient">Das empfangende Plugin.</param>
    ''' <param name="messageStr">Der Name der Nachricht.</param>
    ''' <param name="param">Der zeichenkettenorientierte Parameter, der z.B. mehrere Information übertragen kann.</param>
    ''' <param name="handled">Bei Übergabe gibt die Variable True zurück, wenn die Nachricht verarbeitet wurde, andernfalls False. Wird die Nachricht an mehrere IPlugin-Objekte 
    ''' übergeben, so wird das Feld noch vor dem Versenden auf False zurückgesetzt.</param>
    ''' <returns>Jedes Pluginausgabe; Nothing, wenn das Plugin die Funktion oder eine angegebene Funktion nicht unterstützt. Unterstützt das Plugin die angegebene Funktion, lautet die Rückgabe True.</returns>
    Public Function Message(sender As String, recipient As String, messageStr As String, param As Object, ByRef handled As Boolean) As Object
        ' A recipient matches when the class name starts with it, either as given or after the
        ' prefix "renralin.plugins.console.". Otherwise handled is left as passed in.
        If _className.ToLower.StartsWith("renralin.plugins.console." + recipient.ToLower) OrElse
           _className.ToLower.StartsWith(recipient.ToLower) Then
            Return Plugin.goMessage(sender, messageStr, param, handled)
        End If

        Return Nothing
    End Function

    Public Property HasThrownException As Boolean

    Private Sub InitializePlugin()
        ' oAssembly is read outside the Try. A missing file therefore throws FileNotFoundException
        ' unwrapped, leaves HasThrownException False, and is retried on the next access.
        If HasThrownException OrElse _plugin IsNot Nothing OrElse oAssembly Is Nothing Then Return

        Try

            ' CreateInstance returns Nothing for an unknown class name, and the following call
            ' then fails inside the Try. A type that does not implement IPlugin fails the cast.
            _plugin = CType(oAssembly.CreateInstance(ClassName), IPlugin)
            ' The literal True is passed ByRef through a temporary, so the handled flag is
            ' discarded. A code outside the Int32 range makes Convert throw OverflowException,
            ' which counts as a load failure.
            _initCode = Convert.ToInt32(_plugin.goMessage(vbNullString, "abx.Initialize", "", True))

            ' A negative code drops the instance but does not set HasThrownException, so the next
            ' access creates and initializes the plugin again.
            If _initCode < 0 Then
                _plugin = Nothing
                Debug.Print(String.Format("Plugin {0} konnte nicht initialisiert werden! [Fehler-Code: {1}]", Name, _initCode))
            Else
                _loaded = True

                Debug.Print(String.Format("Plugin {0} geladen.", Name))

            End If
        Catch ex As Exception
            Debug.Print(String.Format("Plugin {0} konnte nicht geladen werden!{1}{2}", Name, Environment.NewLine, ex.Message))

            _plugin = Nothing
            _loaded = False

            ' This flag stops all further load attempts, so only the first failure throws
            ' PluginLoadException.
            HasThrownException = True

            Throw New PluginLoadException(Name, ex)
        End Try
    End Sub

    Public Overrides Function ToString() As String
        ' DisplayName may load the plugin, so ToString can throw PluginLoadException the first
        ' time.
        Return String.Format("{0} - {1} - {2}", DisplayName, ClassName, AssemblyPath)
    End Function
End Class
