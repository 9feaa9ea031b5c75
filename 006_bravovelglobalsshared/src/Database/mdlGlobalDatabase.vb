Imports System.Globalization
Imports bravovel.globals.[shared].Extensions

Namespace Database

    Public Class clsTransactionData

        ''' <summary>
        ''' Stays Nothing unless parameters are passed or set, so readers must handle a missing
        ''' array.
        ''' </summary>
        Private moParams As System.Data.Common.DbParameter()
        Private msQuery As String

        Public Sub New()
            moParams = Nothing
            msQuery = ""
        End Sub

        Public Sub New(ByVal sQuery As String)
            moParams = Nothing
            msQuery = sQuery
        End Sub

        Public Sub New(ByVal sQuery As String, ByVal oParams As System.Data.Common.DbParameter())
            moParams = oParams
            msQuery = sQuery
        End Sub

        Public Property oParams As System.Data.Common.DbParameter()
            Get
                oParams = moParams
            End Get
            Set(ByVal Value As System.Data.Common.DbParameter())
                moParams = Value
            End Set
        End Property

        Public Property sQuery As String
            Get
                sQuery = msQuery
            End Get
            Set(ByVal Value As String)
                msQuery = Value
            End Set
        End Property

        ''' <summary>
        ''' Returns only the query text; the parameters are not included.
        ''' </summary>
        Public Overrides Function ToString() As String
            ToString = msQuery
        End Function
    End Class

    Public Module mdlGlobalDatabase
        ''' <summary>utility function returns the number as numeric-string used for SQL queries stored in Database</summary>
        ''' <returns>formatted numeric-string</returns>
        ''' <remarks>this formatting is needed because of different regional settings of the servers (float format)</remarks>
        Function gsFormatSQLNumString(ByVal value As Object, Optional ByVal [default] As String = "") As String
            ' en-US is used so the decimal separator is always '.'. For example, 1234.5 as a
            ' Double gives "1234.5" even where the server culture writes "1234,5".
            Dim cultureUs As New CultureInfo("en-US")

            ' Nothing and non-numeric values return [default] exactly as given, without quoting.
            If Not IsNumeric(value) Then Return [default]

            If TypeOf value Is Single Then
                Return Single.Parse(value).ToString(cultureUs)
            ElseIf TypeOf value Is Double Then
                Return Double.Parse(value).ToString(cultureUs)
            ElseIf TypeOf value Is Decimal Then
                Return Decimal.Parse(value).ToString(cultureUs)
            Else
                ' All other numeric values, including numeric strings, go through CLng, so any
                ' fraction is rounded to a whole number. Values outside the Long range throw
                ' OverflowException.
                Return CLng(value).ToString(cultureUs)
            End If
        End Function

        ''' <summary>utility function returns the date & time as SQL-DateTime-string closed in quotes used for SQL queries stored in Database</summary>
        ''' <returns>formatted SQL-DateTime-string closed in quotes</returns>
        ''' <remarks>this formatting is needed because of different regional settings of the servers</remarks>
        Function gsSQLDateTimeString(ByVal value As Date) As String
            Return value.ToSQLDateTimeString
        End Function

        ''' <summary>utility function returns the date as SQL-Date-string closed in quotes used for SQL queries stored in Database</summary>
        ''' <returns>formatted SQL-Date-string closed in quotes</returns>
        ''' <remarks>this formatting is needed because of different regional settings of the servers</remarks>
        Function gsSQLDateString(ByVal value As Date) As String
            Return value.ToSQLDateString
        End Function

        ''' <summary>utility function returns the string for SQL-queries stored in Database and closes the string in apostrophes</summary>
        ''' <remarks>This function doubles the apostrophes in the string for SQL queries</remarks>
        Function gsSQLString(ByVal value As String) As String
            Return value.ToSQLString
        End Function

        ''' <summary>utility function to create a DB-connection-String</summary>
        ''' <param name="sServerSystem">the DB-Server system</param>
        ''' <param name="sServer">the DB-Server (e.g. IP-address)</param>
        ''' <param name="sUser">the User with access to the DB</param>
        ''' <param name="sPassword">the assigned Password</param>
        ''' <param name="sDatabase">the default Database</param>
        ''' <returns>the created standardized parameter string</returns>
        Public Function gsGetServerParameterString(ByVal sServerSystem As String, ByVal sServer As String, ByVal sUser As String, ByVal sPassword As String, ByVal sDatabase As String) As String
            ' Builds key:=value pairs separated by ';'; a value containing ';' is written in quotes.
            Dim q = Function(s As String) If(InStr(s, ";") > 0, """" & s & """", s)
            Return String.Format("ServerSystem:={0};Server:={1};User:={2};Password:={3};Database:={4}", q(sServerSystem), q(sServer), q(sUser), q(sPassword), q(sDatabase))
        End Function

    End Module
End Namespace

Namespace Extensions
    Friend Module SQLExtensions

        <Runtime.CompilerServices.Extension()>
        Public Function ToSQLDateTimeString(ByVal value As DateTime) As String
            ' The date part is a fixed eight-digit year-month-day block, so the literal does not
            ' depend on the server's day and month order. The result is quoted by ToSQLString.
            Return value.ToString("yyyyMMdd HH:mm:ss").ToSQLString
        End Function

        <Runtime.CompilerServices.Extension()>
        Public Function ToSQLDateString(ByVal value As DateTime) As String
            Return value.ToString("yyyyMMdd").ToSQLString
        End Function

        <Runtime.CompilerServices.Extension()>
        Public Function ToSQLString(ByVal value As String) As String
            ' Nothing, empty and whitespace-only strings all become the unquoted keyword NULL, so
            ' callers must not wrap the result in quotes again.
            If value.IsFilled Then
                If value.Length > 1000 Then
                    ' Text longer than 1000 characters takes the StringBuilder path, which gives
                    ' the same quoting and escaping.
                    Return value.ToSQLImageString
                Else
                    ' Single quotes are doubled so the value stays one SQL string literal; it's
                    ' becomes 'it''s'.
                    Return String.Format("'{0}'", value.Replace("'", "''"))
                End If
            Else
                Return "NULL"
            End If
        End Function

        <Runtime.CompilerServices.Extension()>
        Public Function ToSQLImageString(ByVal value As String) As String
            Return String.Format("'{0}'", New System.Text.StringBuilder(value).Replace("'", "''").ToString)
        End Function

    End Module

    <DebuggerStepThrough()>
    Public Module StringExtensions

        <Runtime.CompilerServices.Extension()>
        Public Function IsFilled(ByVal value As String) As Boolean
            ' Whitespace-only strings count as not filled, so ToSQLString emits NULL for them.
            Return Not String.IsNullOrWhiteSpace(value)
        End Function

        <Runtime.CompilerServices.Extension()>
        Public Function IsEmpty(ByVal value As String) As Boolean
            Return Not value.IsFilled
        End Function

    End Module
End Namespace
