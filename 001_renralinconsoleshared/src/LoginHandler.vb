' Tracks which plugins are in use on which workstation by keeping one row per plugin, host name,
' Windows account and application login name in the SYS_Logins table. Login inserts that row
' unless it already exists. Logout first stamps LastLogin in SYS_Users and then deletes the
' matching rows, and GetNumberOfLogins counts the rows for one plugin. Every row query takes its
' key values from GetUserDataParameter, so they always come from the current process's host,
' Windows identity and global user data.
Imports renralin.framework
Imports System.Net
Imports System.Data
Imports System.Security.Principal
Imports renralin.console.[shared].Extensions
Imports bravovel.globals.[shared].Database
Imports bravovel.globals.[shared].Abkapselung

Public Class LoginHandler
    Implements ILoginHandler

    Public Function Login() As Boolean Implements ILoginHandler.Login
        ' Before anything else, the ForceShutdown registry value for the current user ID and this
        ' host is set to "0"; this happens even when the login row already exists.
        mdlGlobalRegistry.gbWriteRegistry(CLng(mdlGlobalFramework.goUserData.UserID), Dns.GetHostName(), "UsrMachine", "System", "Login", "ForceShutdown", "0")
        Dim command As String
        Dim parameters As IDictionary(Of String, Object) = GetUserDataParameter()
        ' The existence check makes Login idempotent: a second call with the same four key values
        ' returns True without inserting a duplicate row.
        If mdlGlobalFramework.goData.oAppData.ExistsRow(Tablename, "Plugin = @Plugin AND Station = @Station AND UserName = @UserName AND LoginName = @LoginName", parameters) Then
            Return True
        End If
        command = String.Format(
            "INSERT INTO {0} (Plugin, Station, UserName, LoginName) " &
            "VALUES (@Plugin, @Station, @UserName, @LoginName)", Tablename)
        ' The result is whatever ExecuteSQL reports for the insert, so False means the row could
        ' not be added.
        Return mdlGlobalFramework.goData.oAppData.ExecuteSQL(command, parameters)
    End Function

    Public Function Login(plugin As String) As Boolean Implements ILoginHandler.Login
        mdlGlobalRegistry.gbWriteRegistry(CLng(mdlGlobalFramework.goUserData.UserID), Dns.GetHostName(), "UsrMachine", "System", "Login", "ForceShutdown", "0")
        Dim command As String
        ' Same path as the parameterless Login, except that the Plugin column takes the caller's
        ' value instead of the console's own plugin name.
        Dim parameters As IDictionary(Of String, Object) = GetUserDataParameter(plugin)
        If mdlGlobalFramework.goData.oAppData.ExistsRow("SYS_Logins", "Plugin = @Plugin AND Station = @Station AND UserName = @UserName AND LoginName = @LoginName", parameters) Then
            Return True
        End If
        command = String.Format(
            "INSERT INTO {0} (Plugin, Station, UserName, LoginName) " &
            "VALUES (@Plugin, @Station, @UserName, @LoginName)", Tablename)
        Return mdlGlobalFramework.goData.oAppData.ExecuteSQL(command, parameters)
    End Function

    Public Function Logout() As Boolean Implements ILoginHandler.Logout
        Dim sqlCommand As String
        ' LastLogin is written before the row is removed; SetLastLogin catches its own database
        ' errors, so a failure there only shows a message and never stops the delete.
        SetLastLogin()
        ' This query has no Plugin condition, so it removes the rows for every plugin of this
        ' station, Windows user and login name; the @Plugin value in the parameter set is not
        ' referenced.
        sqlCommand = String.Format(
            "DELETE FROM {0} " &
            "WHERE Station = @Station AND UserName = @UserName AND LoginName = @LoginName", Tablename)

        Return mdlGlobalFramework.goData.oAppData.ExecuteSQL(sqlCommand, GetUserDataParameter())
    End Function

    Public Function Logout(plugin As String) As Boolean Implements ILoginHandler.Logout
        Dim sqlCommand As String
        SetLastLogin()
        sqlCommand = String.Format(
            "DELETE FROM {0} " &
            "WHERE Station = @Station AND UserName = @UserName AND LoginName = @LoginName AND Plugin = @Plugin", Tablename)

        Return mdlGlobalFramework.goData.oAppData.ExecuteSQL(sqlCommand, GetUserDataParameter(plugin))
    End Function

    Private Function GetUserDataParameter() As IDictionary(Of String, Object)
        ' "renralin.console" is the plugin name used for the console's own login.
        Return GetUserDataParameter("renralin.console")
    End Function

    Private Function GetUserDataParameter(plugin As String) As IDictionary(Of String, Object)
        Dim parameters = New Dictionary(Of String, Object)
        If plugin.IsFilled Then
            parameters.Add("@Plugin", plugin)
        End If
        parameters.Add("@Station", Dns.GetHostName())
        parameters.Add("@UserName", WindowsIdentity.GetCurrent().Name)
        parameters.Add("@LoginName", mdlGlobalFramework.goUserData.LoginName)
        Return parameters
    End Function

    Public Sub SetLastLogin() Implements ILoginHandler.SetLastLogin
        SetLastLogin(DateTime.Now, mdlGlobalFramework.goUserData.UserID)
    End Sub

    Public Sub SetLastLogin(lastLoginTime As DateTime) Implements ILoginHandler.SetLastLogin
        SetLastLogin(lastLoginTime, mdlGlobalFramework.goUserData.UserID)
    End Sub

    ''' <summary>
    ''' Errors from the update are caught and shown as a translated error message, so callers never
    ''' receive an exception from this method.
    ''' </summary>
    Public Sub SetLastLogin(lastLoginTime As DateTime, userID As Integer) Implements ILoginHandler.SetLastLogin
        Dim param As New Dictionary(Of String, Object)
        param.Add("@LastLogin", lastLoginTime)
        param.Add("@UserID", userID)
        Dim query As String = String.Format("UPDATE {0} SET LastLogin = @LastLogin WHERE UserID = @UserID", "SYS_Users")
        Try
            mdlGlobalFramework.goData.oAppData.ExecuteSQL(query, param)
        Catch ex As Exception
            MessageProvider.ShowError(String.Format(Translate("Es war nicht möglich, den Zeitpunkt des letzten Logins zu setzen.{0}Fehlermeldung: {1}"), vbNewLine, ex.Message), Translate("Interner Datenbankfehler."))
        End Try
    End Sub

    Private ReadOnly Property Tablename As String
        Get
            Return "SYS_Logins"
        End Get
    End Property

    Public Function GetNumberOfLogins(plugin As String) As Integer Implements ILoginHandler.GetNumberOfLogins
        Dim parameters As New Dictionary(Of String, Object)
        parameters.Add("@Plugin", plugin)
        Dim sql As String = String.Format("SELECT COUNT(1) AS Count FROM {0} WHERE Plugin = @Plugin", Tablename)
        Using data As DataTable = mdlGlobalFramework.goData.oAppData.GetQueryData(sql, parameters)
            ' COUNT always yields exactly one row, so Rows(0) holds the number of SYS_Logins rows
            ' for the plugin, or 0 when there are none.
            Return data.Rows(0).Field(Of Integer)("Count")
        End Using
    End Function
End Class
