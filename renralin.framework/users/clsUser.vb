Imports bravovel.globals.[shared].Misc

Namespace users

    ''' <summary>
    ''' A console user, read from SYS_Users, with the groups of SYS_UserGroupsUsers.
    ''' </summary>
    Public Class clsUser

        ''' <summary>True when the user exists.</summary>
        Public ReadOnly Property Valid As Boolean
        Public ReadOnly Property UserID As Integer
        Public ReadOnly Property LoginName As String = ""
        Public ReadOnly Property FullName As String = ""
        ''' <summary>0 no access, 1 read access to all, 2 full access to all, 3 the rights of SYS_Rights.</summary>
        Public ReadOnly Property GlobalRights As Integer
        Public ReadOnly Property IstSuperUser As Boolean
        Public ReadOnly Property IstChef As Boolean
        Public ReadOnly Property IstVerwalter As Boolean
        ''' <summary>The user's groups: the group name as text, its UserGroupID as item data.</summary>
        Public ReadOnly Property Groups As New List(Of clsListItem)

        Public Sub New(iUserID As Integer)
            Dim oParams As New Dictionary(Of String, Object) From {{"@UserID", iUserID}}
            Dim oTable As DataTable = goQuery("SELECT * FROM SYS_Users WHERE UserID = @UserID", oParams)

            UserID = iUserID
            If oTable.Rows.Count = 0 Then Return

            With oTable.Rows(0)
                Valid = True
                LoginName = CStr(GlobalMisc.Nz(!LoginName, ""))
                FullName = CStr(GlobalMisc.Nz(!UserName, ""))
                GlobalRights = CInt(GlobalMisc.Nz(!GlobalRights, 0))
                IstSuperUser = CBool(GlobalMisc.Nz(!SuperUser, False))
                IstChef = CBool(GlobalMisc.Nz(!Chef, False))
                IstVerwalter = CBool(GlobalMisc.Nz(!Verwalter, False))
            End With
            For Each oRow As DataRow In goQuery("SELECT G.UserGroupID, G.Name FROM SYS_UserGroups G INNER JOIN SYS_UserGroupsUsers GU ON G.UserGroupID = GU.UserGroupID " &
                                                "WHERE GU.UserID = @UserID ORDER BY G.Name", oParams).Rows
                Groups.Add(New clsListItem(CStr(GlobalMisc.Nz(oRow!Name, "")), oRow!UserGroupID))
            Next
        End Sub

    End Class

    ''' <summary>
    ''' A group of console users, read from SYS_UserGroups.
    ''' </summary>
    Public Class clsUserGroup

        ''' <summary>True when the group exists.</summary>
        Public ReadOnly Property Valid As Boolean
        ''' <summary>As clsUser.GlobalRights, for all members of the group.</summary>
        Public ReadOnly Property GlobalRights As Integer

        Public Sub New(iGroupID As Integer)
            Dim oTable As DataTable = goQuery("SELECT GlobalRights FROM SYS_UserGroups WHERE UserGroupID = @UserGroupID",
                                              New Dictionary(Of String, Object) From {{"@UserGroupID", iGroupID}})
            If oTable.Rows.Count = 0 Then Return

            Valid = True
            GlobalRights = CInt(GlobalMisc.Nz(oTable.Rows(0)!GlobalRights, 0))
        End Sub

    End Class

End Namespace
