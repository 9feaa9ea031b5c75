Imports bravovel.globals.shared.Database
Imports bravovel.globals.shared.Misc
Imports Xunit

''' <summary>
''' Checks the helpers for key:=value parameter strings: looking up and counting keys, replacing one
''' element, building a string from a dictionary and splitting it back, and rejecting malformed
''' input. The tests establish that key matching ignores case and surrounding blanks. They also
''' establish that quotes around a value are removed on read and written back when the value holds
''' the delimiter. The database settings class is checked for a round trip through the same format.
''' </summary>
Public Class ParamStringTests

    <Fact>
    Public Sub KeysAreFoundCaseInsensitiveAndQuotedValuesLoseTheirQuotes()
        ' The third value holds the delimiter inside quotes; the expected 'Te;ster' shows that
        ' quoting keeps it in one piece instead of cutting it at the ';'.
        Dim s As String = "ID:=4;ZIP:=""31234"";NAME:=""Te;ster"""
        Assert.Equal("4", gsParamStr("id", s))
        ' ' Zip ' still finds ZIP, so the lookup trims the key as well as ignoring its case.
        Assert.Equal("31234", gsParamStr(" Zip ", s))
        Assert.Equal("Te;ster", gsParamStr("name", s))
        Assert.Equal("fehlt", gsParamStr("city", s, sDefault:="fehlt"))
        Assert.True(gbIsParamStr("zip", s))
        Assert.False(gbIsParamStr("city", s))
        ' The count is 3 even though one value contains a ';', so counting respects quotes too.
        Assert.Equal(3, glParamCount(s))
        Assert.Equal(0, glParamCount(""))
    End Sub

    <Fact>
    Public Sub OtherDelimiterAndOperator()
        Dim s As String = "a=1|b=2"
        ' gsParamStr takes the operator before the delimiter.
        Assert.Equal("2", gsParamStr("b", s, "=", "|"c))
        ' glParamCount takes the delimiter before the operator, the reverse of gsParamStr.
        Assert.Equal(2, glParamCount(s, "|"c, "="))
    End Sub

    <Fact>
    Public Sub ReplaceRebuildsTheStringAndKeepsAMissingKeyUnchanged()
        ' The result is rebuilt from the parsed pairs rather than patched in place: keys come back
        ' lower-cased and every element ends with ';'.
        Assert.Equal("id:=4;zip:=7;", gsReplaceParamStrElement("zip", "ID:=4;ZIP:=5", "7"))
        ' With no zip key, the input is returned as given, keeping its casing and without a
        ' trailing ';'.
        Assert.Equal("ID:=4", gsReplaceParamStrElement("zip", "ID:=4", "7"))
    End Sub

    <Fact>
    Public Sub AValueWithTheDelimiterIsWrittenBackInQuotes()
        ' Replacing Ort rebuilds all elements, so the name value containing '; ' must be quoted
        ' again; otherwise reading name would return only the text before the ';'.
        Dim s As String = gsReplaceParamStrElement("Ort", "ID:=4;ZIP:=""31 234"";Name:=""Meier; Max"";Ort:=Bonn", "Kiel")
        Assert.Equal("Meier; Max", gsParamStr("name", s))
        Assert.Equal("Kiel", gsParamStr("ort", s))
        ' The same rule applies through clsDatabaseSettings: a password containing ';' survives
        ' ToString and parsing back.
        Assert.Equal("pw;1", New clsDatabaseSettings(New clsDatabaseSettings("MSSQL", "srv", "sa", "pw;1", "appbox").ToString()).sPassword)
    End Sub

    <Fact>
    Public Sub CreateAndSplitAreInverse()
        Dim d As New Dictionary(Of String, String) From {{"server", "db1"}, {"user", "sa"}}
        Dim s As String = gsCreateParamStr(d)
        ' The expected string follows the order in which the pairs were added and ends with ';'.
        Assert.Equal("server:=db1;user:=sa;", s)
        Dim back As Dictionary(Of String, String) = goSplitParamStr(s, ";"c, ":=")
        ' The dictionaries are compared entry by entry, so the trailing ';' must not produce an
        ' extra empty key.
        Assert.Equal(d, back)
    End Sub

    <Fact>
    Public Sub MalformedStringsThrow()
        ' Keys that differ only in case are duplicates, matching the case-insensitive lookup. An
        ' unclosed quote and text after a closing quote are the other rejected forms.
        Assert.Throws(Of ArgumentException)(Function() goSplitParamStr("a:=1;A:=2", ";"c, ":="))
        Assert.Throws(Of ArgumentException)(Function() goSplitParamStr("a:=""1", ";"c, ":="))
        Assert.Throws(Of ArgumentException)(Function() goSplitParamStr("a:=""1"" x;b:=2", ";"c, ":="))
    End Sub

    <Fact>
    Public Sub DatabaseSettingsToAndFromTheParameterString()
        Dim settings As New clsDatabaseSettings("MSSQL", "srv", "sa", "pw", "appbox")
        Dim s As String = settings.ToString()
        ' Unlike gsCreateParamStr, this string has no trailing ';' and keeps the mixed-case field
        ' names.
        Assert.Equal("ServerSystem:=MSSQL;Server:=srv;User:=sa;Password:=pw;Database:=appbox", s)
        Dim back As New clsDatabaseSettings(s)
        Assert.Equal("MSSQL", back.sServerSystem)
        Assert.Equal("srv", back.sServer)
        Assert.Equal("sa", back.sUser)
        Assert.Equal("pw", back.sPassword)
        Assert.Equal("appbox", back.sDatabase)

        Dim changes As Integer = 0
        AddHandler back.DataChanged, Sub(sender) changes += 1
        ' Assigning the value already held raises no DataChanged; only the change to "other"
        ' counts, which gives 1.
        back.sServer = "srv"
        back.sServer = "other"
        Assert.Equal(1, changes)
        back.Clear()
        ' Clear leaves the fields as empty strings, not Nothing.
        Assert.Equal("", back.sServer)
    End Sub

End Class
