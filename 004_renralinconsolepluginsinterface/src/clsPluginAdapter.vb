Imports System.Windows.Forms

''' <summary>
''' Definiert eine implementierende Klasse als Pluginklasse, die vom Anwendungsserver verwendet werden kann.
''' </summary>
Public MustInherit Class clsExtensionAdapter
    Inherits clsPluginAdapter

    ''' <summary>
    ''' Gibt die Erweiterungen zurück, die von diesem Plugin registriert werden sollen.
    ''' </summary>
    ''' <returns>Eine Array von Zeichenketten, die die Dateierweiterungen enthalten. Die Punkte sollten nicht angegeben werden.</returns>
    Public MustOverride Overrides Function goGetExtensions() As String()

    ''' <summary>
    ''' Gibt an, ob bzw. welche Einstellungsdialoge vorhanden sind.
    ''' </summary>
    ''' <returns>True, falls Einstellungsdialoge vorhanden sind.</returns>
    ''' <remarks>Diese Methode muss nicht überschrieben werden, sollte es aber trotzdem.</remarks>
    Public Overrides Function gbHasSettingsDialog() As Boolean
        ' Without an override the extension adapter reports no settings dialog, so subclasses
        ' only need to supply extensions, a form lookup and menu items.
        Return False
    End Function
    Public Overrides Function gbHasUserSettingsDialog() As Boolean
        Return False
    End Function


    ''' <summary>
    ''' Dieser Einsprungspunkt wird aufgerufen, wenn das Plugin über einen festgelegten Umweg geladen wird.
    ''' </summary>
    ''' <remarks>Die Implementierung dieses Einsprungpunktes ist optional.</remarks>
    Public Overrides Sub gEntry(Key As String)
        'Dieser Einsprungspunkt wird aufgerufen, wenn das Plugin über einen festgelegten Umweg geladen wird.
        'Die Implementierung dieses Einsprungpunktes ist optional.

    End Sub

    ''' <summary>
    ''' This returns Nothing, not an empty array, so "abx.GetMenuItems" answers Nothing while
    ''' still reporting the message as handled.
    ''' </summary>
    Public Overrides Function goGetMenuItems() As String()
        Return Nothing
    End Function

End Class

''' <summary>
''' Definiert eine implementierende Klasse als Pluginklasse, die vom Anwendungsserver verwendet werden kann.
''' </summary>
Public MustInherit Class clsPluginAdapter
    Implements IPlugin

    ''' <summary>
    ''' Gibt ein Array von Zeichenketten zurück, die die Menüeinträge repräsentieren, die dem Benutzer präsentiert werden. Sie sollten zum Beispiel die Schlüssel von Formularen oder Gadgets enthalten. 
    ''' </summary>
    Public MustOverride Function goGetMenuItems() As String()

    ''' <summary>
    ''' Erzeugt und gibt das Formular mit dem angegebenen Schlüssel zurück.
    ''' </summary>
    ''' <param name="Key">Der Schlüssel des Formulars, das zurückgegeben werden soll.</param>
    ''' <returns>Das Formular, das dem gegebenem Schlüssel entspricht. Gibt null (Nothing) zurück, falls für den gegebenen Schlüssel kein Formular zur Verfügung steht.</returns>
    Public MustOverride Function goGetForm(Key As String) As Form

    ''' <summary>
    ''' Gibt an, ob bzw. welche Einstellungsdialoge vorhanden sind.
    ''' </summary>
    ''' <returns>True, falls Einstellungsdialoge vorhanden sind.</returns>
    ''' <remarks>Diese Methode muss nicht überschrieben werden, sollte es aber trotzdem.</remarks>
    Public MustOverride Function gbHasSettingsDialog() As Boolean
    Public MustOverride Function gbHasUserSettingsDialog() As Boolean

    ''' <summary>
    ''' Gibt den vollqualifizierten Namen zurück.
    ''' </summary>
    ''' <returns>Gibt den vollqualifizierten Namen des Plugins zurück.</returns>
    Protected Function gsName() As String
        Dim iCount As Integer
        Dim sName As String       'Enthält den vollen Name

        ' This cuts the type name and the separator before it off the full name, leaving the
        ' namespace. For example, "renralin.plugins.console.crm.Main" gives index 27, so iCount
        ' is 26 and sName is "renralin.plugins.console.crm". A type outside any namespace gives
        ' iCount -1, and Substring throws.
        iCount = Me.GetType().FullName.LastIndexOf(Me.GetType().Name) - 1
        sName = Me.GetType().FullName.Substring(0, iCount)

        ' The prefix is compared case-insensitively, and only the first namespace segment
        ' after it is kept. For example, "renralin.plugins.console.crm.forms" becomes
        ' "renralin.plugins.console.crm". Namespaces without the prefix are returned unchanged.
        If sName.ToLower.StartsWith("renralin.plugins.console".ToLower) Then
            sName = sName.Substring("renralin.plugins.console".Length + 1)
            If sName.Contains(".") Then sName = sName.Substring(0, sName.IndexOf("."))
            sName = String.Format("{0}.{1}", "renralin.plugins.console", sName)
        End If

        gsName = sName

    End Function

    ''' <summary>
    ''' Overrides that answer their own messages can pass anything else on to MyBase.goMessage
    ''' to keep these default answers.
    ''' </summary>
    Public Overridable Function goMessage(sender As String, message As String, param As Object, ByRef handled As Boolean) As Object Implements IPlugin.goMessage

        goMessage = Nothing
        ' Nothing as a Boolean is False, so every call starts unhandled, whatever the caller
        ' passed in. An unknown message leaves it False and returns Nothing.
        handled = Nothing

        ' Both sides are lowered, so message names match regardless of case.
        Select Case message.ToLower
            Case "abx.DisplayText".ToLower
                handled = True
                goMessage = gsDisplayText()

            Case "abx.VersionText".ToLower
                handled = True
                goMessage = gsVersionText

            Case "abx.Initialize".ToLower
                handled = True
                ' The host converts this value to Int32 and treats a negative code as a failed
                ' initialization.
                goMessage = glInitialize()

            Case "abx.LicenceRequired".ToLower
                handled = True
                goMessage = gbLicenseRequired

            Case "abx.LicenceVersionLength".ToLower
                handled = True
                Return giLicenceVersionLength()

            Case "abx.Entry".ToLower
                ' TypeOf Nothing Is String is False, so a missing parameter throws
                ' ArgumentException instead of reaching gEntry. handled is set only after
                ' gEntry returns, so it stays False if gEntry throws.
                If TypeOf (param) Is String Then
                    gEntry(param)
                    handled = True
                Else
                    Throw New System.ArgumentException( _
                        String.Format("Die Funktion {0} erwartet eine Zeichenkette als Parameter.", "abx.Entry"))
                End If

            Case "abx.GetExtensions".ToLower
                handled = True
                Return goGetExtensions()

            Case "abx.GetGadgets".ToLower
                handled = True
                Return goGetGadgets()

            Case "abx.GetForm".ToLower
                ' Here handled is set before the call, so the message counts as handled even
                ' when goGetForm returns Nothing for an unknown key.
                If TypeOf (param) Is String Then
                    handled = True
                    goMessage = goGetForm(param)
                Else
                    Throw New System.ArgumentException( _
                        String.Format("Die Funktion {0} erwartet eine Zeichenkette als Parameter.", "abx.GetForm"))
                End If

            Case "abx.OpenFormMultiple".ToLower
                If TypeOf (param) Is String Then
                    handled = True
                    goMessage = gbOpenFormMultiple(param)
                Else
                    Throw New System.ArgumentException( _
                        String.Format("Die Funktion {0} erwartet eine Zeichenkette als Parameter.", "abx.OpenFormMultiple"))
                End If

            Case "abx.GetMenuItems".ToLower
                handled = True
                goMessage = goGetMenuItems()

            Case "abx.HasSettingsDialog".ToLower
                handled = True
                goMessage = gbHasSettingsDialog()

            Case "abx.HasUserSettingsDialog".ToLower
                handled = True
                goMessage = gbHasUserSettingsDialog()

            Case "abx.CheckDatabase".ToLower
                handled = True
                goMessage = gbCheckDatabase()

            Case "abx.GetProperty".ToLower
                If TypeOf (param) Is String Then
                    handled = True
                    goMessage = goGetProperty(param)
                Else
                    Throw New System.ArgumentException( _
                        String.Format("Die Funktion {0} erwartet eine Zeichenkette als Parameter.", "abx.GetProperty"))
                End If

        End Select

    End Function


    ''' <summary>
    ''' Dieser Einsprungspunkt wird aufgerufen, wenn das Plugin gestartet wird.
    ''' Die jeweilige Implementierung hat zunächst das entsprechende Formular (Key) anzuzeigen und dann die angegebenen Dateierweiterungen beim System zu registrieren.
    ''' </summary>
    ''' <param name="Key">Der Schlüssel des Formulars, das angezeigt werden soll.</param>
    ''' <param name="Extensions">Die Dateierweiterungen, die bei Systemstart zu laden sind.</param>
    ''' <remarks>Die Implementierung dieses Einsprungpunktes ist optional.</remarks>
    Public Overridable Sub gEntry(Key As String, Extensions As String)


    End Sub

    ''' <summary>
    ''' Dieser Einsprungspunkt wird aufgerufen, wenn das Plugin über einen festgelegten Umweg geladen wird.
    ''' </summary>
    ''' <remarks>Die Implementierung dieses Einsprungpunktes ist optional.</remarks>
    Public Overridable Sub gEntry(Key As String)
        'Dieser Einsprungspunkt wird aufgerufen, wenn das Plugin über einen festgelegten Umweg geladen wird.
        'Die Implementierung dieses Einsprungpunktes ist optional.

    End Sub

    ''' <summary>
    ''' gbLicenseRequired 
    ''' Liefert, ob eine Lizenz zur Verwendung dieses Plugins erforderlich ist
    ''' </summary>
    ''' <remarks>Die Implementierung dieses Einsprungpunktes ist optional.</remarks>
    Public Overridable ReadOnly Property gbLicenseRequired As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' gsVersionText 
    ''' Liefert die Versionsinformation
    ''' </summary>
    ''' <remarks>Die Implementierung dieses Einsprungpunktes ist optional.</remarks>
    Public Overridable ReadOnly Property gsVersionText As String
        Get
            Return String.Empty
        End Get
    End Property

    Public Overridable Function goTCPMessage(oDataPackage As bravovel.globals.shared.Communication.clsTCPDataPackage, ByRef bHandled As Boolean) As Object
        'Diese Funktion muss nur implementiert werden, wenn auf TCP-Pakete reagiert werden 
        'soll, die an das Plugin oder einen seiner Agenten gerichtet sind.

        Return Nothing

    End Function


    ''' <summary>
    ''' Dieser Einsprungspunkt wird aufgerufen, bevor das Plugin verwendet wird.
    ''' Die jeweilige Implementierung kann für alle erforderlichen Vorbereitungen verwendet werden. Diese sollten aber möglichst BEREITS bei der Installation bzw. Deinstallation bewerkstelligt werden, da Programminitialisierung,
    ''' abgesehen von der Überprüfung der Datenbank, unnötig Zeit in Anspruch nimmt.
    ''' </summary>
    ''' <remarks>Die Implementierung dieses Einsprungpunktes ist optional.</remarks>
    Public Overridable Function glInitialize() As Long

        ' Nothing as a Long is 0, which the host treats as a successful initialization.
        Return Nothing

    End Function

    ''' <summary>
    ''' Ermöglicht das Festlegen der Länge des Lizenzschlüssels, der zu verwenden ist.
    ''' </summary>
    ''' <returns>Die Version des Lizenzschlüssels, der zu verwenden ist.</returns>
    Public Overridable Function giLicenceVersionLength() As Integer

        'Kompatibilitätsmodus

        Return 2

    End Function

    ''' <summary>
    ''' Dieser Einsprungpunkt wird aufgerufen, um zu erfahren, ob ein Formular mehrfach geöffnet werden kann.
    ''' </summary>
    ''' <returns>True, wenn das Formular mehrfach geöffnet werden kann.</returns>
    ''' <remarks>Die Implementierung dieses Einsprungpunktes ist optional.</remarks>
    Public Overridable Function gbOpenFormMultiple(Key As String) As Boolean

        ' By default every form may be opened more than once.
        Return True

    End Function

    ''' <summary>
    ''' Dieser Einsprungpunkt wird aufgerufen, um zu erfahren, ob und wie die Datenbankstruktur zu überprüfen wäre.
    ''' </summary>
    ''' <returns>True, wenn die Datenbankstruktur in Ordnung ist, andernfalls False.</returns>
    ''' <remarks>Die Implemetierung dieser Methode ist optional.</remarks>
    Public Overridable Function gbCheckDatabase() As Boolean

        ' By default no check is made and the database structure is reported as correct.
        Return True

    End Function

    ''' <summary>
    ''' By default every key yields Nothing, while "abx.GetProperty" still reports the message
    ''' as handled.
    ''' </summary>
    Public Overridable Function goGetProperty(Key As String) As Object
        'Diese Funktion müssen Sie implementieren, wenn Sie Werte aus dem Plugin abrufen können möchten.

        Return Nothing

    End Function

    Public Overridable Function goGetExtensions() As String()

        ' An empty array rather than Nothing lets callers enumerate the result without a null
        ' check.
        Return {}

    End Function

    Public Overridable Function goGetGadgets() As String()

        Return {}

    End Function

    Public Overridable Function gsDisplayText() As String

        ' This keeps the last segment of the derived name. For example,
        ' "renralin.plugins.console.crm" shows as "crm".
        gsDisplayText = gsName()
        If gsDisplayText.Contains(".") Then gsDisplayText = gsDisplayText.Substring(gsDisplayText.LastIndexOf(".") + 1)

    End Function

End Class
