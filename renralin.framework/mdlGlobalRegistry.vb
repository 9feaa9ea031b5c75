''' <summary>
''' The console's registry, kept in the table APP_Registry. A value is addressed by its token
''' "UserID\Station\RootKey\Section" and its property "Class\Key"; user 0 at station "*" stands for
''' all users.
''' </summary>
Public Module mdlGlobalRegistry

    ''' <summary>Reads a value for all users.</summary>
    Public Function gsGetRegistry(sRootKey As String, sSection As String, sClass As String, sKey As String, sDefault As String) As String
        Return gsGetRegistry(0, "*", sRootKey, sSection, sClass, sKey, sDefault)
    End Function

    ''' <summary>Reads a value by its token (a trailing "\" is ignored) and property.</summary>
    Public Function gsGetRegistry(sToken As String, sProperty As String, sDefault As String) As String
        Return msRead(sToken.TrimEnd("\"c), sProperty, sDefault, "")
    End Function

    ''' <summary>Reads a value of a user at a station; sMemo receives the memo of the entry.</summary>
    Public Function gsGetRegistry(lUserID As Long, Optional sStation As String = "*", Optional sRootKey As String = "", Optional sSection As String = "",
                                  Optional sClass As String = "", Optional sKey As String = "", Optional sDefault As String = "", Optional ByRef sMemo As String = "") As String
        Return msRead(String.Join("\", lUserID, sStation, sRootKey, sSection), sClass & "\" & sKey, sDefault, sMemo)
    End Function

    ''' <summary>Writes a value for all users.</summary>
    Public Function gbWriteRegistry(sRootKey As String, sSection As String, sClass As String, sKey As String, sValue As String) As Boolean
        Return gbWriteRegistry(0, "*", sRootKey, sSection, sClass, sKey, sValue)
    End Function

    ''' <summary>
    ''' Writes a value by its token and property. A token "UserID\Station\RootKey\Section" fills
    ''' those columns; any other token counts as a section for all users.
    ''' </summary>
    Public Function gbWriteRegistry(sToken As String, sProperty As String, sValue As String) As Boolean
        Dim asToken As String() = sToken.TrimEnd("\"c).Split("\"c)
        Dim asProperty As String() = sProperty.Split({"\"c}, 2)
        Dim oColumns As New Dictionary(Of String, Object) From {{"@UserID", 0}, {"@Station", "*"}, {"@RootKey", ""}, {"@Section", String.Join("\", asToken)},
            {"@Class", If(asProperty.Length = 2, asProperty(0), "")}, {"@Key", asProperty.Last()}}

        If asToken.Length >= 4 AndAlso IsNumeric(asToken(0)) Then
            oColumns("@UserID") = CLng(asToken(0))
            oColumns("@Station") = asToken(1)
            oColumns("@RootKey") = asToken(2)
            oColumns("@Section") = String.Join("\", asToken.Skip(3))
        End If
        Return mbWrite(String.Join("\", asToken), sProperty, oColumns, sValue, Nothing)
    End Function

    ''' <summary>Writes a value of a user at a station, and its memo when one is given.</summary>
    Public Function gbWriteRegistry(lUserID As Long, sStation As String, sRootKey As String, sSection As String, sClass As String, sKey As String, sValue As String,
                                    Optional sMemo As String = Nothing) As Boolean
        Dim oColumns As New Dictionary(Of String, Object) From {{"@UserID", lUserID}, {"@Station", sStation}, {"@RootKey", sRootKey}, {"@Section", sSection},
            {"@Class", sClass}, {"@Key", sKey}}

        Return mbWrite(String.Join("\", lUserID, sStation, sRootKey, sSection), sClass & "\" & sKey, oColumns, sValue, sMemo)
    End Function

    Private Function msRead(sToken As String, sProperty As String, sDefault As String, ByRef sMemo As String) As String
        Dim oTable As DataTable = goQuery("SELECT TOP 1 Value, Memo FROM APP_Registry WHERE Token = @Token AND Property = @Property",
                                          New Dictionary(Of String, Object) From {{"@Token", sToken}, {"@Property", sProperty}})
        If oTable.Rows.Count = 0 Then Return sDefault

        sMemo = If(TypeOf oTable.Rows(0)("Memo") Is String, CStr(oTable.Rows(0)("Memo")), "")
        Return If(TypeOf oTable.Rows(0)("Value") Is String, CStr(oTable.Rows(0)("Value")), sDefault)
    End Function

    Private Function mbWrite(sToken As String, sProperty As String, oColumns As Dictionary(Of String, Object), sValue As String, sMemo As String) As Boolean
        Dim oParams As New Dictionary(Of String, Object)(oColumns) From {{"@Token", sToken}, {"@Property", sProperty}, {"@Value", sValue}, {"@Memo", sMemo}}

        If goQuery("SELECT Token FROM APP_Registry WHERE Token = @Token AND Property = @Property", oParams).Rows.Count = 0 Then
            Return gbExec("INSERT INTO APP_Registry (Token, Property, UserID, Station, RootKey, Section, Class, [Key], Value, Memo) " &
                          "VALUES (@Token, @Property, @UserID, @Station, @RootKey, @Section, @Class, @Key, @Value, @Memo)", oParams)
        End If
        Return gbExec("UPDATE APP_Registry SET Value = @Value" & If(sMemo Is Nothing, "", ", Memo = @Memo") & " WHERE Token = @Token AND Property = @Property", oParams)
    End Function

End Module
