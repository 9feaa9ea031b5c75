' Holds the server system, server, database, user and password for a database connection, and
' raises DataChanged whenever a property setter actually changes one of them. The values can start
' empty, be read from a parameter string, or be passed one by one. ToString hands them to
' gsGetServerParameterString to build a string again. Constructors and Clear write the fields
' directly, so they never raise DataChanged.
Imports bravovel.globals.[shared].Database
Imports bravovel.globals.[shared].Misc

Namespace Database
Public Class clsDatabaseSettings
    'Datenhaltung
    Private msServer As String
    Private msDatabase As String
    Private msUser As String
    Private msPassword As String
    Private msServerSystem As String

    'Delegierte
    Public Delegate Sub DataChangedEventHandler(ByVal Sender As Object)

    'Ereignisse
    Public Event DataChanged As DataChangedEventHandler

    'Konstruktoren
    Public Sub New()
        Clear()
    End Sub

    Public Sub New(ByVal sParamStr As String)
        ' Each key is looked up separately in sParamStr, using ":=" and ";" as separators. Because
        ' the fields are assigned directly, no DataChanged event fires while the object is being
        ' built.
        msServer = gsParamStr("Server", sParamStr, ":=", ";"c, "")
        msDatabase = gsParamStr("Database", sParamStr, ":=", ";"c, "")
        msUser = gsParamStr("User", sParamStr, ":=", ";"c, "")
        msPassword = gsParamStr("Password", sParamStr, ":=", ";"c, "")
        msServerSystem = gsParamStr("ServerSystem", sParamStr, ":=", ";"c, "")
    End Sub

    Public Sub New(ByVal sServerSystem As String, ByVal sServer As String, ByVal sUser As String, ByVal sPassword As String, ByVal sDatabase As String)
        Clear()
        msServer = sServer
        msDatabase = sDatabase
        msUser = sUser
        msPassword = sPassword
        msServerSystem = sServerSystem
    End Sub

    'Eigenschaften
    Public Property sServer() As String
        Get
            Return msServer
        End Get
        Set(value As String)
            ' VB's <> treats Nothing and "" as equal for strings. So setting Nothing over an empty
            ' server leaves the field unchanged and raises no event.
            If msServer <> value Then
                msServer = value
                RaiseEvent DataChanged(Me)
            End If
        End Set
    End Property

    Public Property sDatabase() As String
        Get
            Return msDatabase
        End Get
        Set(value As String)
            If msDatabase <> value Then
                msDatabase = value
                RaiseEvent DataChanged(Me)
            End If
        End Set
    End Property

    Public Property sUser() As String
        Get
            Return msUser
        End Get
        Set(value As String)
            If msUser <> value Then
                msUser = value
                RaiseEvent DataChanged(Me)
            End If
        End Set
    End Property

    Public Property sPassword() As String
        Get
            Return msPassword
        End Get
        Set(value As String)
            If msPassword <> value Then
                msPassword = value
                RaiseEvent DataChanged(Me)
            End If
        End Set
    End Property

    Public Property sServerSystem() As String
        Get
            Return msServerSystem
        End Get
        Set(value As String)
            If msServerSystem <> value Then
                msServerSystem = value
                RaiseEvent DataChanged(Me)
            End If
        End Set
    End Property

    'Methoden
    Public Sub Clear()
        ' Resets every field to "" without raising DataChanged, so subscribers are not told about
        ' the reset.
        msServer = ""
        msDatabase = ""
        msUser = ""
        msPassword = ""
        msServerSystem = ""
    End Sub

    'Overrides
    Public Overrides Function ToString() As String
        ' The arguments follow the order of the five-argument constructor, not the order the
        ' fields are declared in.
        Return gsGetServerParameterString(msServerSystem, msServer, msUser, msPassword, msDatabase)
    End Function
End Class
End Namespace
