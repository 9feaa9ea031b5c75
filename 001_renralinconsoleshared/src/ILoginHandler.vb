''' <summary>
''' Logs in and out globally or for a named plugin and returns a Boolean result, records the last
''' login time with an optional user id, and counts logins per plugin.
''' </summary>
Public Interface ILoginHandler

    Function Login() As Boolean
    Function Login(ByVal plugin As String) As Boolean
    Function Logout() As Boolean
    Function Logout(ByVal plugin As String) As Boolean
    Sub SetLastLogin()
    Sub SetLastLogin(ByVal lastLoginTime As DateTime)
    Sub SetLastLogin(ByVal lastLoginTime As DateTime, ByVal userID As Integer)
    Function GetNumberOfLogins(ByVal plugin As String) As Integer

End Interface
