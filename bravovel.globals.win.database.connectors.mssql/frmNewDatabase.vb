Imports System.IO
Imports bravovel.globals.shared.Database
Imports bravovel.globals.shared.Misc
Imports bravovel.globals.shared.database.connectors.mssql
Imports bravovel.globals.win.database

''' <summary>
''' Legt auf einem SQL Server eine neue Datenbank an, führt das Initialisierungsskript darin aus
''' und prüft sie mit der Prüfabfrage.
''' </summary>
Public Class frmNewDatabase
    Implements INewDatabaseForm

    ''' <summary>
    ''' An empty proof query skips the check after creation.
    ''' </summary>
    Private ReadOnly msProofQuery As String
    ''' <summary>
    ''' Full path of the script, split into directory and file name for bExecSQLScript. A bare file
    ''' name yields an empty directory, so the "db" folder beside the program is used.
    ''' </summary>
    Private ReadOnly msInitSQLScript As String

    Public Sub New(ByVal sProofQuery As String, ByVal sInitSQLScript As String)
        InitializeComponent()
        msProofQuery = sProofQuery
        msInitSQLScript = sInitSQLScript
    End Sub

    Public ReadOnly Property Server As String Implements INewDatabaseForm.Server
        Get
            Return txtServer.Text
        End Get
    End Property

    Public ReadOnly Property User As String Implements INewDatabaseForm.User
        Get
            Return txtUser.Text
        End Get
    End Property

    Public ReadOnly Property Password As String Implements INewDatabaseForm.Password
        Get
            Return txtPassword.Text
        End Get
    End Property

    Public ReadOnly Property Database As String Implements INewDatabaseForm.Database
        Get
            Return txtDatabase.Text
        End Get
    End Property

    ''' <summary>
    ''' Legt die Datenbank an und richtet sie ein.
    ''' </summary>
    ''' <returns>"" bei Erfolg, sonst die Fehlermeldung</returns>
    Private Function sCreateDatabase() As String
        Dim oConnector As New clsMSSQLConnector
        Dim oError As Exception = Nothing
        ' Checked before any connection is opened.
        If Database.Trim = "" Then Return "Bitte geben Sie den Namen der Datenbank ein!"

        ' Connects to "master" because the target database does not exist yet.
        Dim oServer As New clsDatabaseConnection(oConnector, gsGetServerParameterString("MSSQL", Server, User, Password, "master"))
        If Not oServer.bConnectionOpen Then Return "Es konnte keine Verbindung zum Server hergestellt werden!"
        ' Closing brackets are doubled inside the bracketed name. Example: "a]b" gives CREATE
        ' DATABASE [a]]b].
        Dim bCreated As Boolean = oServer.bExecSQL("CREATE DATABASE [" & Database.Replace("]", "]]") & "]", oError)
        oServer.Close()
        ' bExecSQL put the failing exception into oError, so its message goes to the user.
        If Not bCreated Then Return oError.Message

        ' A second connection into the new database, so the script's batches run there rather than
        ' in master.
        Dim oData As New clsDatabaseConnection(oConnector, gsGetServerParameterString("MSSQL", Server, User, Password, Database))
        Try
            ' bExecSQLScript returns False when the file is missing or at the first failing batch;
            ' batches run before that remain in the database.
            If msInitSQLScript <> "" AndAlso Not oData.bExecSQLScript(Path.GetFileName(msInitSQLScript), Path.GetDirectoryName(msInitSQLScript)) Then
                Return "Das Skript " & msInitSQLScript & " konnte nicht ausgeführt werden!"
            End If
            ' Any error makes oGetQueryData return Nothing; an empty result still passes.
            If msProofQuery <> "" AndAlso oData.oGetQueryData(msProofQuery) Is Nothing Then
                Return "Die neue Datenbank besteht die Prüfung nicht!"
            End If
        Finally
            ' Runs on the early Returns too, so the connection to the new database is always
            ' closed.
            oData.Close()
        End Try
        Return ""
    End Function

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        Dim sError As String = sCreateDatabase()
        If sError = "" Then
            ' The dialog closes only on success; on an error it stays open so the input can be
            ' corrected.
            DialogResult = DialogResult.OK
        Else
            MessageBox.Show(sError, Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
    End Sub

End Class
