Imports bravovel.globals.shared.Database

Namespace database.dialogs

    ''' <summary>
    ''' Dialog für Server, Anmeldung und Datenbank einer Datenbankverbindung. Die Eingaben stehen
    ''' in oDatabaseSettings; der Dialog eines Datenbanksystems leitet davon ab und liefert mit
    ''' oReadDatabases die Datenbanken des Servers.
    ''' </summary>
    Public Class frmSQLServerdatenBase

        ''' <summary>
        ''' ReloadDatabases raises this after oReadDatabases and before filling cboDatabase.
        ''' Handlers get the same list object, so entries they add or remove there change what the
        ''' combo offers.
        ''' </summary>
        Public Event BeforeReadDatabases(ByVal Sender As Object, ByVal Settings As clsDatabaseSettings, ByVal Databases As List(Of String))
        ''' <summary>
        ''' ValidationResult starts as the outcome of opening a test connection. Handlers may
        ''' overwrite it, and ValidateDatabase returns whatever value the handlers leave.
        ''' </summary>
        Public Event ValidateDatabaseConnection(ByVal Sender As Object, ByVal Settings As clsDatabaseSettings, ByRef ValidationResult As Boolean)

        Protected ReadOnly moDatabaseEngine As clsDatabaseEngine
        Protected ReadOnly moDatabaseConnector As IDatabaseConnector
        Private moDatabaseSettings As clsDatabaseSettings
        ''' <summary>
        ''' Reentrancy guard shared by mShowSettings and mControlChanged. Copying settings into the
        ''' controls fires TextChanged, and copying controls into the settings can fire DataChanged.
        ''' Without the flag, each copy would bounce back mid-way and write half-updated values.
        ''' </summary>
        Private mbShowing As Boolean

        Public Sub New(ByVal oDatabaseEngine As clsDatabaseEngine, ByVal oDatabaseConnector As IDatabaseConnector)
            InitializeComponent()
            moDatabaseEngine = oDatabaseEngine
            moDatabaseConnector = oDatabaseConnector
            ' Assigns through the property, not the field, so the DataChanged handler is attached
            ' and the controls are filled right away. The settings start with the connector's
            ' database system and empty values.
            oDatabaseSettings = New clsDatabaseSettings(oDatabaseConnector.sDatabaseSystem, "", "", "", "")
        End Sub

        Public Property oDatabaseSettings As clsDatabaseSettings
            Get
                Return moDatabaseSettings
            End Get
            Set(value As clsDatabaseSettings)
                ' Detaches from the previous settings object so it no longer drives this dialog's
                ' controls; on the first assignment the field is still Nothing.
                If moDatabaseSettings IsNot Nothing Then RemoveHandler moDatabaseSettings.DataChanged, AddressOf mShowSettings
                moDatabaseSettings = value
                AddHandler moDatabaseSettings.DataChanged, AddressOf mShowSettings
                ' Shows the new values at once instead of waiting for their next DataChanged.
                mShowSettings(value)
            End Set
        End Property

        ''' <summary>
        ''' Zeigt die Einstellungen und lädt die Datenbanken des Servers.
        ''' </summary>
        Public Sub SelectDatabase()
            mShowSettings(moDatabaseSettings)
            ' Showing first puts the server and login into the controls; ReloadDatabases then
            ' refills cboDatabase and sets its text back to sDatabase.
            ReloadDatabases()
        End Sub

        ''' <summary>
        ''' Prüft die Verbindung; die Handler von ValidateDatabaseConnection geben das Ergebnis vor.
        ''' </summary>
        Public Function ValidateDatabase() As Boolean
            Dim bResult As Boolean = False
            Try
                ' The constructor opens the connection by default and swallows an open failure, so
                ' bConnectionOpen reports whether the server and login work.
                Dim oConnection As New clsDatabaseConnection(moDatabaseConnector, moDatabaseSettings.ToString)
                bResult = oConnection.bConnectionOpen
                oConnection.Close()
            Catch ex As Exception
            End Try
            ' Raised after the own test, so handlers see its result and may replace it.
            RaiseEvent ValidateDatabaseConnection(Me, moDatabaseSettings, bResult)
            Return bResult
        End Function

        Public Sub ReloadAvailableSevers()
            cboServer.Items.Clear()
            ' Lists every server the connector reports; the MSSQL connector returns an empty list
            ' when the network search fails.
            cboServer.Items.AddRange(moDatabaseConnector.oGetAllSQLServerInNetwork().ToArray)
        End Sub

        Public Sub ReloadDatabases()
            Dim oDatabases As List(Of String) = oReadDatabases()
            RaiseEvent BeforeReadDatabases(Me, moDatabaseSettings, oDatabases)
            cboDatabase.Items.Clear()
            ' Clearing and refilling the items can change the combo's text, so the next line
            ' restores it from the settings.
            cboDatabase.Items.AddRange(oDatabases.ToArray)
            cboDatabase.Text = moDatabaseSettings.sDatabase
        End Sub

        ''' <summary>
        ''' Die Datenbanken des eingestellten Servers; der Dialog des Datenbanksystems liefert sie.
        ''' </summary>
        Protected Overridable Function oReadDatabases() As List(Of String)
            ' Base dialog knows no database system and offers nothing; a dialog for a concrete
            ' system overrides this.
            Return New List(Of String)
        End Function

        Private Sub mShowSettings(ByVal Sender As Object)
            ' Skips the copy while mControlChanged is writing the controls into these settings.
            If mbShowing Then Return
            mbShowing = True
            cboServer.Text = moDatabaseSettings.sServer
            txtUser.Text = moDatabaseSettings.sUser
            txtPassword.Text = moDatabaseSettings.sPassword
            cboDatabase.Text = moDatabaseSettings.sDatabase
            mbShowing = False
        End Sub

        ''' <summary>
        ''' One handler for all four controls copies all four values, so the settings always match
        ''' the whole form.
        ''' </summary>
        Private Sub mControlChanged(sender As Object, e As EventArgs) Handles cboServer.TextChanged, txtUser.TextChanged, txtPassword.TextChanged, cboDatabase.TextChanged
            If mbShowing Then Return
            mbShowing = True
            moDatabaseSettings.sServer = cboServer.Text
            moDatabaseSettings.sUser = txtUser.Text
            moDatabaseSettings.sPassword = txtPassword.Text
            moDatabaseSettings.sDatabase = cboDatabase.Text
            mbShowing = False
        End Sub

        Private Sub cboDatabase_DropDown(sender As Object, e As EventArgs) Handles cboDatabase.DropDown
            ' Reloads on every dropdown, so the list follows the server and login currently typed
            ' in.
            ReloadDatabases()
        End Sub

        Private Sub cmdTest_Click(sender As Object, e As EventArgs) Handles cmdTest.Click
            ' The Boolean result is dropped here; it reaches the host only through the
            ' ValidateDatabaseConnection handlers.
            ValidateDatabase()
        End Sub

    End Class

End Namespace
