Imports System.Text
Imports renralin.console.shared.Extensions

Namespace Extensions


        ''' <summary>
        ''' Each function returns a finished SQL literal that already contains its quotes or NULL,
        ''' so callers must not quote the result again.
        ''' </summary>
        Friend Module SQLExtensions
                ''' <summary>
                ''' Wirft die Datetime zu einem String, welcher für eine SQL Abfrage funktioniert
                ''' </summary>
                ''' <param name="value">Der Wert, welcher ausgewertet wird</param>
                ''' <returns> Ergibt ein String für die SQL Abfrage </returns>
                <System.Runtime.CompilerServices.Extension>
                Public Function ToSQLDateTimeString(ByVal value As Date) As String
                        ' Uses an unseparated year-month-day form with a 24-hour clock, so the
                        ' value is read the same way whatever the server's date language.
                        Return ToSQLString(value.ToString("yyyyMMdd HH:mm:ss"))
                End Function


                ''' <summary>
                ''' Wirft die Date zu einem String, welcher für eine SQL Abfrage funktioniert
                ''' </summary>
                ''' <param name="value">Der Wert, welcher ausgewertet wird</param>
                ''' <returns> Ergibt ein String für die SQL Abfrage </returns>
                <System.Runtime.CompilerServices.Extension>
                Public Function ToSQLDateString(ByVal value As Date) As String
                        ' Only the date part is written, so any time of day is dropped.
                        Return ToSQLString(value.ToString("yyyyMMdd"))
                End Function


                ''' <summary>
                ''' Wirft ein String zu einem String, welcher für eine SQL Abfrage funktioniert
                ''' </summary>
                ''' <param name="value">Der Wert, welcher ausgewertet wird</param>
                ''' <returns> Ergibt ein String für die SQL Abfrage </returns>
                ''' <remarks>Alle single_quate ' werden ausgewertet</remarks>
                <System.Runtime.CompilerServices.Extension>
                Public Function ToSQLString(ByVal value As String) As String
                        ' Text longer than 1000 characters is quoted by ToSQLImageString instead,
                        ' which produces the same quoted form.
                        If value.IsFilled AndAlso value.Length > 1000 Then Return ToSQLImageString(value)

                        ' Null, empty or whitespace-only text becomes the keyword NULL rather than
                        ' ''. Single quotes are doubled, so it's becomes 'it''s'.
                        Return If(value.IsFilled() = True,
                                  String.Format("'{0}'", value.Replace("'", "''")),
                                  "NULL")
                End Function

                ''' <summary>
                ''' Wirft ein String zu einem String, welcher für eine SQL Abfrage funktioniert
                ''' </summary>
                ''' <param name="value">Der Wert, welcher ausgewertet wird</param>
                ''' <returns> Ergibt ein String für die SQL Abfrage </returns>
                ''' <remarks>Alle single_quate ' werden ausgewertet</remarks>
                <System.Runtime.CompilerServices.Extension>
                Public Function ToSQLImageString(ByVal value As String) As String

                        ' Unlike ToSQLString, this never maps to NULL: empty or whitespace text
                        ' stays quoted, and a null value gives ''.
                        Dim buffer = New StringBuilder(value)

                        Return $"'{buffer.Replace("'", "''").ToString}'"
                End Function

                ' The gs... functions of bravovel.globals.shared.Database.mdlGlobalDatabase, called as
                ' extension methods.
                <System.Runtime.CompilerServices.Extension>
                Public Function gsSQLString(ByVal value As String) As String
                        Return bravovel.globals.[shared].Database.gsSQLString(value)
                End Function

                <System.Runtime.CompilerServices.Extension>
                Public Function gsSQLDateTimeString(ByVal value As Date) As String
                        Return bravovel.globals.[shared].Database.gsSQLDateTimeString(value)
                End Function

                <System.Runtime.CompilerServices.Extension>
                Public Function gsFormatSQLNumString(ByVal value As String) As String
                        Return bravovel.globals.[shared].Database.gsFormatSQLNumString(value)
                End Function

        End Module


End Namespace
