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
    Inherits Form
    Implements INewDatabaseForm

    Private ReadOnly msProofQuery As String
    Private ReadOnly msInitSQLScript As String

    Private ReadOnly txtServer As New TextBox With {.Dock = DockStyle.Fill}
    Private ReadOnly txtUser As New TextBox With {.Dock = DockStyle.Fill}
    Private ReadOnly txtPassword As New TextBox With {.Dock = DockStyle.Fill, .UseSystemPasswordChar = True}
    Private ReadOnly txtDatabase As New TextBox With {.Dock = DockStyle.Fill}
    Private WithEvents cmdOK As New Button With {.Text = "Anlegen", .AutoSize = True}
    Private ReadOnly cmdCancel As New Button With {.Text = "Abbrechen", .AutoSize = True, .DialogResult = DialogResult.Cancel}

    Public Sub New(ByVal sProofQuery As String, ByVal sInitSQLScript As String)
        msProofQuery = sProofQuery
        msInitSQLScript = sInitSQLScript
        Dim oLayout As New TableLayoutPanel With {.Dock = DockStyle.Fill, .ColumnCount = 2}
        oLayout.ColumnStyles.Add(New ColumnStyle(SizeType.AutoSize))
        oLayout.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100))
        For Each oPair In {({"Server", txtServer}), ({"Benutzer", txtUser}), ({"Kennwort", txtPassword}), ({"Neue Datenbank", txtDatabase})}
            oLayout.Controls.Add(New Label With {.Text = CStr(oPair(0)), .AutoSize = True, .Anchor = AnchorStyles.Left})
            oLayout.Controls.Add(CType(oPair(1), Control))
        Next
        Dim oButtons As New FlowLayoutPanel With {.AutoSize = True}
        oButtons.Controls.AddRange({cmdOK, cmdCancel})
        oLayout.Controls.Add(oButtons, 1, 4)
        Controls.Add(oLayout)
        Text = "Neue Datenbank"
        ClientSize = New Size(400, 170)
        AcceptButton = cmdOK
        CancelButton = cmdCancel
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
        If Database.Trim = "" Then Return "Bitte geben Sie den Namen der Datenbank ein!"

        Dim oServer As New clsDatabaseConnection(oConnector, gsGetServerParameterString("MSSQL", Server, User, Password, "master"))
        If Not oServer.bConnectionOpen Then Return "Es konnte keine Verbindung zum Server hergestellt werden!"
        Dim bCreated As Boolean = oServer.bExecSQL("CREATE DATABASE [" & Database.Replace("]", "]]") & "]", oError)
        oServer.Close()
        If Not bCreated Then Return oError.Message

        Dim oData As New clsDatabaseConnection(oConnector, gsGetServerParameterString("MSSQL", Server, User, Password, Database))
        Try
            If msInitSQLScript <> "" AndAlso Not oData.bExecSQLScript(Path.GetFileName(msInitSQLScript), Path.GetDirectoryName(msInitSQLScript)) Then
                Return "Das Skript " & msInitSQLScript & " konnte nicht ausgeführt werden!"
            End If
            If msProofQuery <> "" AndAlso oData.oGetQueryData(msProofQuery) Is Nothing Then
                Return "Die neue Datenbank besteht die Prüfung nicht!"
            End If
        Finally
            oData.Close()
        End Try
        Return ""
    End Function

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        Dim sError As String = sCreateDatabase()
        If sError = "" Then
            DialogResult = DialogResult.OK
        Else
            MessageBox.Show(sError, Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
    End Sub

End Class
