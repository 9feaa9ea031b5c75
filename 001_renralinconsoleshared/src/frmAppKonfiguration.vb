' Dialog that edits one app configuration: the constructor binds a clsSettings to the given file
' name, and Load embeds an MSSQL server-settings subform in pnlAppServer, seeded with the stored
' database settings. On an OK close, the Closing handler requires a valid connection and a
' non-blank name, copies the settings back, writes them, and cancels the close on any failure. The
' mbClosing flag silences the message boxes of the validation handler while Closing runs, so only
' Closing's own message is shown.
Imports System.ComponentModel
Imports renralin.console.shared.database
Imports renralin.console.shared.Extensions
Imports renralin.framework
Imports bravovel.globals.shared.Cryptography
Imports bravovel.globals.shared.Database
Imports bravovel.globals.win
Imports bravovel.globals.win.database
Imports bravovel.globals.win.database.dialogs
Imports bravovel.globals.win.Misc
Imports Infragistics.Win.UltraWinEditors
Imports System.IO

''' <summary>
''' Dialog zum bearbeiten einer App-Konfigurationsdatei
''' </summary>
Public Class frmAppKonfiguration

	Inherits Form

	''' <summary>
	''' True while the Closing handler runs; it is reset to False whenever the close is cancelled,
	''' so later validations show their messages again.
	''' </summary>
	Private mbClosing As Boolean

	Private moSettings As clsSettings
	''' <summary>
	''' WithEvents lets moDatabaseSettingsForm_ValidateDatabaseConnection answer this subform's
	''' ValidateDatabaseConnection event.
	''' </summary>
	Private WithEvents moFormServer As frmSQLServerdatenBase

	Public Sub New(ByVal sConfigFileName As String)

		InitializeComponent()
		' Load reads gsConfigName and oDatabaseSettings from this object, and gsGetConfigFileName
		' returns the file name stored here.
		moSettings = New clsSettings
		moSettings.gsConfigFile = sConfigFileName
		Translate(Me)

	End Sub

	Private Sub frmAppKonfiguration_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
		Dim Crypto = New clsTripleDES("KEY-PLACEHOLDER-24-CHARS", "IV-PLACE")

		mbClosing = False

		Dim Connector = clsDatabaseSystems.GetInstance.GetConnectorForms("MSSQL")

		' Without an MSSQL forms connector the connection cannot be edited, so Load throws instead
		' of showing an empty panel.
		If Connector IsNot Nothing Then

			moFormServer = Connector.GetFormSQLServerdaten(goData, goData.goGetDatabaseConnector("MSSQL"))
			txtKonfiguration.Text = moSettings.gsConfigName


			' The stored settings are assigned before the subform is placed and SelectDatabase
			' runs, so it starts from them.
			moFormServer.oDatabaseSettings = moSettings.oDatabaseSettings
			GlobalMisc.InsertFormInControl(moFormServer, pnlAppServer)
			moFormServer.SelectDatabase()
		Else
			Throw New Exception(Translate("Die Formulare zur Bearbeitung der Datenbankverbindung können nicht geladen werden!"))
		End If
	End Sub

	Private Sub frmAppKonfiguration_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles MyBase.Closing
		mbClosing = True

		' Only an OK close is checked and saved; any other result closes without saving.
		If DialogResult = DialogResult.OK Then
			' mbClosing is already True here, so the validation handler below shows none of its
			' own messages during this check.
			If moFormServer.ValidateDatabase = False Then
				MessageBox.Show(Translate("Die angegebene Datenverbindung ist nicht gültig!"), Translate("Konfiguration bearbeiten"), MessageBoxButtons.OK,
												MessageBoxIcon.Exclamation)
				' Each failure cancels the close and clears mbClosing, so the dialog stays open
				' with the entered values.
				e.Cancel = True
				mbClosing = False
				Exit Sub
			End If
			' Trim makes a name of only spaces count as missing.
			If Trim(txtKonfiguration.Text) = "" Then
				MessageBox.Show(Translate("Bitte geben Sie eine Konfigurationsbezeichnung ein!"), Translate("Konfiguration bearbeiten"), MessageBoxButtons.OK,
												MessageBoxIcon.Exclamation)
				e.Cancel = True
				mbClosing = False
				Exit Sub
			Else
				moSettings.gsConfigName = txtKonfiguration.Text
			End If
			' The settings are copied back only after both checks pass and are written last; if
			' the write fails, the dialog stays open.
			moSettings.oDatabaseSettings = moFormServer.oDatabaseSettings
			If moSettings.gbWriteSettings = False Then
				MessageBox.Show(Translate("Beim Speichern der Konfiguration ist ein Fehler aufgetreten!"), Translate("Konfiguration bearbeiten"), MessageBoxButtons.OK,
												MessageBoxIcon.Exclamation)
				e.Cancel = True
				mbClosing = False
				Exit Sub
			End If
		End If
	End Sub

	Public ReadOnly Property gsGetConfigFileName() As String
		Get
			Return moSettings.gsConfigFile
		End Get
	End Property

	''' <summary>
	''' Creates a new database from db\base.sql next to the executable, e.g. C:\App\db\base.sql for
	''' an executable in C:\App, then points the subform at it.
	''' </summary>
	Private Sub cmdNewDatabase_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdNewDatabase.Click
		Dim newDatabaseForm As Form = Nothing

		Dim Connector = clsDatabaseSystems.GetInstance.GetConnectorForms("MSSQL")

		If Connector IsNot Nothing Then
			newDatabaseForm = Connector.GetFormNewDatabase("SELECT * FROM SYS_Users", Path.Combine(Path.Combine(Path.GetDirectoryName(Application.ExecutablePath), "db"), "base.sql"))
			If newDatabaseForm.ShowDialog = DialogResult.OK Then
				' The server list is reloaded, then the new form's values are copied; the casts
				' throw if that form does not implement INewDatabaseForm.
				moFormServer.ReloadAvailableSevers()

				moFormServer.oDatabaseSettings.sServer = CType(newDatabaseForm, INewDatabaseForm).Server
				moFormServer.oDatabaseSettings.sUser = CType(newDatabaseForm, INewDatabaseForm).User
				moFormServer.oDatabaseSettings.sPassword = CType(newDatabaseForm, INewDatabaseForm).Password
				moFormServer.oDatabaseSettings.sDatabase = CType(newDatabaseForm, INewDatabaseForm).Database
				' Validates the database just created.
				moFormServer.ValidateDatabase()
			End If

		End If
	End Sub

	''' <summary>
	''' Counts a connection as valid only if it opens and the database holds a user table named
	''' SYS_Users; the answer goes back through ByRef ValidationResult.
	''' </summary>
	Private Sub moDatabaseSettingsForm_ValidateDatabaseConnection(ByVal Sender As Object, ByVal Settings As clsDatabaseSettings, ByRef ValidationResult As Boolean) Handles moFormServer.ValidateDatabaseConnection
		Dim oConDatenbank As clsDatabaseConnection
		Dim sConnectionString As String
		Dim sql As String
		Dim oTable As DataTable

		' Starts as False, so every path except a found table reports the connection as invalid.
		ValidationResult = False

		sql = "SELECT * FROM dbo.sysobjects "
		' The IsUserTable = 1 test restricts the match to a user table, so a view or other object
		' named SYS_Users does not count.
		sql = sql & "WHERE Id = OBJECT_ID(N'[SYS_Users]') AND OBJECTPROPERTY(Id, N'IsUserTable') = 1"

		If sql = "" Then
			Exit Sub
		End If

		sConnectionString = gsGetServerParameterString("MSSQL", Settings.sServer, Settings.sUser, Settings.sPassword, Settings.sDatabase)
		oConDatenbank = New clsDatabaseConnection(goData.goGetDatabaseConnector("MSSQL"), sConnectionString, True)
		' There are three outcomes: no connection, a query with no row or Nothing, or a row found;
		' only the last one sets True.
		If oConDatenbank.bCheckConnection Then
			oTable = oConDatenbank.oGetQueryData(sql)
			If oTable IsNot Nothing Then
				If oTable.Rows.Count = 0 Then
					' Messages appear only outside Closing, which shows its own message instead.
					If Not mbClosing Then MessageBox.Show(Translate("Die angegebene Datenbank ist keine app.box 3.0 Datenbank!"), Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
				Else
					If Not mbClosing Then MessageBox.Show(Translate("Die angegebene Datenbankverbindung wurde erfolgreich getestet!"), Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
					ValidationResult = True
				End If
			Else
				If Not mbClosing Then MessageBox.Show(Translate("Die angegebene Datenbank ist keine app.box 3.0 Datenbank!"), Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
			End If
		Else
			If Not mbClosing Then MessageBox.Show(Translate("Es konnte keine Verbingung zu der angegebenen Datenbank hergestellt werden!"), Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
		End If
	End Sub

End Class
