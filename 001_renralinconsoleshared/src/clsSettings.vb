Imports System
Imports System.Xml
Imports System.Text
Imports System.Security
Imports System.IO
Imports System.Windows.Forms

Imports bravovel.globals.shared
Imports bravovel.globals.shared.Cryptography
Imports bravovel.globals.shared.Database

Imports renralin.framework

Public Class clsSettings

#Region " Mitgliedsvariablen "

    ''' <summary>
    ''' Declared WithEvents so its DataChanged event reaches moDatabaseSettings_DataChanged and
    ''' marks the settings dirty; assigning a new object through oDatabaseSettings moves that
    ''' handler to the new instance.
    ''' </summary>
    Private WithEvents moDatabaseSettings As clsDatabaseSettings

    Private mbLocalized As Boolean
    ''' <summary>
    ''' Dirty flag: gbWriteSettings writes only while it is True, and SaveFile and gbReadSettings
    ''' reset it.
    ''' </summary>
    Private mbChanged As Boolean
    Private msConfigFile As String
    ''' <summary>
    ''' Set only by mSetConfigFile, from whether the newly chosen file exists and reads without an
    ''' exception.
    ''' </summary>
    Private mbValid As Boolean

    Private msConfigName As String

#End Region

#Region " Öffentliche Funktionen "

    ''' <summary>
    ''' Konstruktor der Settings-Klasse
    ''' </summary>
    Public Sub New()
        '*
        '* Constructor
        '*
        mbChanged = False
        moDatabaseSettings = New clsDatabaseSettings
        msConfigFile = ""
        mbChanged = False
        mbValid = False
        msConfigName = ""
        mbLocalized = False

    End Sub

#End Region

#Region " Öffentliche Properties "

    ''' <summary>
    ''' Die aktuellen DB-Einstellungen
    ''' </summary>
    Public Property oDatabaseSettings() As clsDatabaseSettings
        Get
            Return moDatabaseSettings
        End Get
        Set(ByVal value As clsDatabaseSettings)
            ' The settings count as changed on every assignment, even when the same instance is
            ' assigned again.
            moDatabaseSettings = value
            mbChanged = True
        End Set
    End Property
    ''' <summary>
    ''' Die aktuelle Config-Datei
    ''' </summary>
    Public Property gsConfigFile() As String
        Get
            Return msConfigFile
        End Get
        Set(ByVal sFileName As String)
            mSetConfigFile(sFileName)
            ' Must follow mSetConfigFile, because gbReadSettings clears mbChanged; setting it
            ' afterwards keeps the object dirty after a file switch.
            mbChanged = True
        End Set
    End Property

    ''' <summary>
    ''' Der Name der Konfigurationsdatei, wie er in den Einstellungen angezeigt werden soll.
    ''' </summary>
    Public Property gsConfigName() As String
        Get
            ' Falls back to the file path when no description is set. For example, an empty
            ' msConfigName with msConfigFile "C:\cfg\a.cfg" returns "C:\cfg\a.cfg".
            If msConfigName = "" Then
                gsConfigName = msConfigFile
            Else
                gsConfigName = msConfigName
            End If
        End Get
        Set(ByVal value As String)
            ' The settings are marked changed only when the new name actually differs, so
            ' assigning the same name does not force a save.
            If msConfigName <> value Then
                msConfigName = value
                mbChanged = True
            End If
        End Set
    End Property
    Public ReadOnly Property bLocalized() As Boolean
        Get
            Return mbLocalized
        End Get
    End Property
    ''' <summary>
    ''' Gibt die den Validierungsstatus der geladenen Einstellungen wieder
    ''' </summary>
    Public ReadOnly Property gbValid() As Boolean
        Get
            Return mbValid
        End Get
    End Property
#End Region

#Region " Private Funktionen "


    ''' <summary>
    ''' Führt die gesetzten Einstellungen durch
    ''' </summary>
    Public Function gbWriteSettings() As Boolean
        Dim oSaveFileDlg As SaveFileDialog
        Dim sDefaultDir As String

        ' Starts as True, so the method reports success without writing anything when nothing has
        ' changed.
        gbWriteSettings = True

        If mbChanged Then
            '* Daten geändert
            If Trim$(msConfigFile) = "" Then
                sDefaultDir = Path.GetDirectoryName(Application.ExecutablePath)
                oSaveFileDlg = New SaveFileDialog()

                ' The dialog opens in the cfg subfolder of the executable's directory if it
                ' exists, otherwise in the executable's directory itself.
                If Directory.Exists(Path.Combine(sDefaultDir, "cfg")) Then sDefaultDir = Path.Combine(sDefaultDir, "cfg")
                oSaveFileDlg.InitialDirectory = sDefaultDir
                oSaveFileDlg.Title = "Konfiguration speichern"
                oSaveFileDlg.Filter = "Konfigurationsdatei (*.cfg)|*.cfg|Alle Dateien (*.*)|*.*"
                oSaveFileDlg.DefaultExt = "*.cfg"
                oSaveFileDlg.CheckPathExists = True

                If oSaveFileDlg.ShowDialog() = DialogResult.OK Then
                    msConfigFile = oSaveFileDlg.FileName
                Else
                    ' Cancelling the dialog returns False and leaves msConfigFile empty, so the
                    ' next call prompts again.
                    gbWriteSettings = False
                End If
            End If

            If gbWriteSettings Then
                gbWriteSettings = SaveFile(msConfigFile)
            End If
        End If
    End Function


    ''' <summary>
    ''' Saves current settings to specified config file
    ''' </summary>
    Public Function SaveFile(ByVal filename As String) As Boolean
        ' Key and IV must match those used in gbReadSettings, or the stored User and Password
        ' attributes cannot be decrypted.
        Dim oDES As New clsTripleDES("<config-key>", "<config-iv>")
        Dim oEncoding As New UTF8Encoding()
        ' The writer is opened outside the Try, so an exception while creating the file goes to
        ' the caller instead of producing False.
        Dim oXMLWriter As XmlTextWriter = New XmlTextWriter(filename, oEncoding)

        Try
            With oXMLWriter
                .Formatting = Xml.Formatting.Indented
                .Indentation = 4

                .WriteStartDocument()
                ' All settings go into attributes of a single Configuration element. Only User and
                ' Password are encrypted; server, database and server system are stored as plain
                ' text.
                .WriteStartElement("Configuration")
                .WriteAttributeString("Description", msConfigName)
                .WriteAttributeString("Server", moDatabaseSettings.sServer)
                .WriteAttributeString("Database", moDatabaseSettings.sDatabase)
                .WriteAttributeString("User", oDES.Encrypt(moDatabaseSettings.sUser))
                .WriteAttributeString("Password", oDES.Encrypt(moDatabaseSettings.sPassword))
                .WriteAttributeString("ServerSystem", moDatabaseSettings.sServerSystem)
                .WriteEndElement()
                .Close()
            End With

            ' The dirty flag is cleared only after the document has been closed without an
            ' exception.
            mbChanged = False
            Return True
        Catch ex As Exception
            oXMLWriter.Close()
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Laden und Prüfen der Einstellungen
    ''' </summary>
    ''' <returns>True, wenn erfolgreich</returns>
    Public Function gbReadSettings() As Boolean
        ' Reads from msConfigFile rather than from a parameter, so the path must already be set
        ' (mSetConfigFile does this before calling).
        Dim oDES As New clsTripleDES("<config-key>", "<config-iv>")
        Dim oXMLReader As XmlReader = New XmlTextReader(msConfigFile) With {.DtdProcessing = DtdProcessing.Prohibit}
        Dim sNodeName As String

        gbReadSettings = True

        ' Settings and description are cleared first, so attributes missing from the file stay
        ' empty instead of keeping earlier values.
        moDatabaseSettings.Clear()
        msConfigName = ""

        Try
            With oXMLReader
                While .Read()
                    Select Case .NodeType
                        Case XmlNodeType.Element
                            sNodeName = .Name

                            '*
                            '* Attribute durchlaufen
                            '*
                            If .AttributeCount > 0 Then
                                While .MoveToNextAttribute

                                    ' Only attributes of elements named Configuration are used;
                                    ' attributes of any other element are skipped.
                                    If sNodeName = "Configuration" Then

                                        If .Name = "Description" Then msConfigName = .Value
                                        If .Name = "Server" Then moDatabaseSettings.sServer = .Value
                                        If .Name = "Database" Then moDatabaseSettings.sDatabase = .Value
                                        ' Decrypted with the same TripleDES key and IV that
                                        ' SaveFile used to encrypt.
                                        If .Name = "User" Then moDatabaseSettings.sUser = oDES.Decrypt(.Value)
                                        If .Name = "Password" Then moDatabaseSettings.sPassword = oDES.Decrypt(.Value)
                                        If .Name = "ServerSystem" Then moDatabaseSettings.sServerSystem = .Value

                                    End If

                                End While
                            End If

                            ' Runs after every element, so a file with no ServerSystem attribute
                            ' ends up as "MSSQL".
                            If moDatabaseSettings.sServerSystem = "" Then moDatabaseSettings.sServerSystem = "MSSQL"
                    End Select
                End While
                .Close()
            End With
        Catch
            oXMLReader.Close()
            gbReadSettings = False
        End Try

        ' Cleared whether or not the read succeeded, so freshly loaded values never count as
        ' unsaved changes.
        mbChanged = False

    End Function

    ''' <summary>
    ''' Prüft die Verbindung zur Datenbank
    ''' </summary>
    Public Function gbCheckDatabase() As Boolean
        Dim oConnector As IDatabaseConnector
        Dim oOpenDB As clsDatabaseConnection

        gbCheckDatabase = False
        ' Looks up the connector registered on the framework's database engine under the
        ' configured server system; an unknown system returns False without trying a connection.
        oConnector = CType(mdlGlobalFramework.goData, clsDatabaseEngine).goGetDatabaseConnector(moDatabaseSettings.sServerSystem)
        If oConnector IsNot Nothing Then

            ' The connection string comes from moDatabaseSettings.ToString().
            oOpenDB = New clsDatabaseConnection(oConnector, moDatabaseSettings.ToString(), True)

            If oOpenDB IsNot Nothing Then
                gbCheckDatabase = oOpenDB.bCheckConnection
                ' The connection is closed right after the check, so the test leaves no connection
                ' open.
                If oOpenDB.bConnectionOpen Then oOpenDB.oConnection.Close()
                oOpenDB = Nothing
            End If
        End If
    End Function

    ''' <summary>
    ''' Neue Konfigurationsdatei hinzufügen und initialisieren
    ''' </summary>
    ''' <param name="sFileName"></param>
    Private Sub mSetConfigFile(ByVal sFileName As String)
        ' Paths are compared case-insensitively, so a change of case alone does not reload the
        ' file or reset mbValid.
        If LCase(sFileName) <> LCase(msConfigFile) Then
            msConfigFile = sFileName
            mbValid = False
            ' mbValid becomes True only if the file exists and gbReadSettings finishes without an
            ' exception; otherwise it stays False.
            If mbExistsConfigFile() Then mbValid = gbReadSettings()
        End If
    End Sub

    ''' <summary>
    ''' Gibt an, ob die Konfigurationsdatei existiert
    ''' </summary>
    Private Function mbExistsConfigFile() As Boolean
        mbExistsConfigFile = File.Exists(msConfigFile)
    End Function


    ''' <summary>
    ''' Änderungs-Event auslösen
    ''' </summary>
    ''' <param name="sender"></param>
    Private Sub moDatabaseSettings_DataChanged(ByVal sender As Object) Handles moDatabaseSettings.DataChanged
        mbChanged = True
    End Sub

#End Region

End Class
