Imports System.Globalization
Imports System.Threading
Imports bravovel.globals.shared.Database
Imports Xunit

''' <summary>
''' Checks the functions that turn values into SQL literal text: strings in apostrophes with inner
''' apostrophes doubled, or NULL; dates in a fixed digits-only pattern; and numbers with a decimal
''' point regardless of culture. The number test switches the thread culture and restores it in
''' Finally, so later tests on the same thread keep their culture.
''' </summary>
Public Class SqlLiteralTests

    <Fact>
    Public Sub StringsAreQuotedAndEmptyBecomesNull()
        Assert.Equal("'it''s'", gsSQLString("it's"))
        Assert.Equal("NULL", gsSQLString(Nothing))
        ' A string of blanks is treated like Nothing and becomes NULL rather than ''.
        Assert.Equal("NULL", gsSQLString("   "))
        ' A 1200-character value ending in an apostrophe shows that the text is not cut short and
        ' that the final apostrophe is doubled before the closing one.
        Dim lang As String = New String("x"c, 1200) & "'"
        Assert.Equal("'" & New String("x"c, 1200) & "'''", gsSQLString(lang))
    End Sub

    <Fact>
    Public Sub DatesAreWrittenIndependentOfTheCulture()
        Dim d As New Date(2024, 3, 7, 14, 5, 9)
        Assert.Equal("'20240307 14:05:09'", gsSQLDateTimeString(d))
        Assert.Equal("'20240307'", gsSQLDateString(d))
    End Sub

    <Fact>
    Public Sub NumbersUseThePointWhateverTheCulture()
        Dim old As CultureInfo = Thread.CurrentThread.CurrentCulture
        ' de-DE uses a comma as the decimal separator, so culture-bound formatting would give
        ' "1234,5".
        Thread.CurrentThread.CurrentCulture = New CultureInfo("de-DE")
        Try
            Assert.Equal("1234.5", gsFormatSQLNumString(1234.5R))
            Assert.Equal("2.25", gsFormatSQLNumString(2.25D))
            Assert.Equal("3", gsFormatSQLNumString("3"))
            ' A non-numeric string yields the given default; Nothing with no default yields an
            ' empty string.
            Assert.Equal("NULL", gsFormatSQLNumString("abc", "NULL"))
            Assert.Equal("", gsFormatSQLNumString(Nothing))
        Finally
            Thread.CurrentThread.CurrentCulture = old
        End Try
    End Sub

    <Fact>
    Public Sub ServerParameterString()
        Assert.Equal("ServerSystem:=MSSQL;Server:=s;User:=u;Password:=p;Database:=d",
                     gsGetServerParameterString("MSSQL", "s", "u", "p", "d"))
    End Sub

End Class
