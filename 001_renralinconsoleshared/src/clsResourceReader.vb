' Single shared instance that keeps the current culture and its SYS_Sprachen culture key in step:
' setting either one looks the other up in SYS_Sprachen and assigns the thread's UI culture. It
' also reads the per-form control texts of SYS_SprachenControls and inserts missing rows with
' their designer default. The shared methods of clsResourceManager read sCultureKey and call the
' two query methods.
Imports System.Threading
Imports System.Globalization
Imports System.Resources
Imports bravovel.globals.[shared].Database
Imports bravovel.globals.[shared].Misc
Imports System.Data
Imports renralin.framework

Public Class clsResourceReader
    ''' <summary>
    ''' Defaults used until a setter runs; "(none)" is also the key of the default rows.
    ''' </summary>
    Private moCulture As CultureInfo = New CultureInfo("de-DE")
    Private msCultureKey As String = "(none)"
    Private Shared moResourceReader As clsResourceReader = Nothing

    Public ReadOnly Property sCultureKey As String
        Get
            Return msCultureKey
        End Get
    End Property

    ''' <summary>
    ''' Created on the first call and returned unchanged on every later call.
    ''' </summary>
    Public Shared Function GetInstance() As clsResourceReader
        If (moResourceReader Is Nothing) Then
            moResourceReader = New clsResourceReader()
        End If
        Return moResourceReader
    End Function

    Public Sub gSetCultureByKey(sCultureKey As String)
        Dim sCulture As String
        ' Looks up the Culture name for the key, with "de-DE" as the Nz fallback when nothing is
        ' found.
        sCulture = CStr(Nz(goData.oAppData.oLookup("Culture", "SYS_Sprachen", "CultureKey = " & gsSQLString(sCultureKey)), "de-DE"))
        msCultureKey = sCultureKey
        moCulture = New CultureInfo(sCulture)
        ' CurrentUICulture applies to the calling thread only; clsResourceManager.GetString(name)
        ' reads it.
        System.Threading.Thread.CurrentThread.CurrentUICulture = moCulture
    End Sub

    ''' <summary>
    ''' Builds a CultureInfo from the name, which throws for an unknown name, and delegates to the
    ''' CultureInfo overload.
    ''' </summary>
    Public Sub gSetCulture(ByVal sCulture As String)
        moCulture = New CultureInfo(sCulture)
        gSetCulture(moCulture)
    End Sub

    Public Sub gSetCulture(ByVal oCulture As CultureInfo)
        moCulture = oCulture
        ' Reverse lookup from culture name to key; an unmapped culture falls back to "(none)".
        msCultureKey = CStr(Nz(goData.oAppData.oLookup("CultureKey", "SYS_Sprachen", "Culture = " & gsSQLString(moCulture.Name)), "(none)"))
        System.Threading.Thread.CurrentThread.CurrentUICulture = moCulture
    End Sub

    ''' <summary>
    ''' Returns one ResourceSettings per row for the form and culture key, or an empty list when the
    ''' query yields Nothing.
    ''' </summary>
    Public Function gsGetAllResourceStrings(ByVal sForm As String, ByVal sCultureKey As String) As IEnumerable(Of ResourceSettings)

        Dim sSQL As String
        Dim objResultData As DataTable
        Dim objResultSet As New List(Of ResourceSettings)

        sSQL = "SELECT * FROM SYS_SprachenControls "
        sSQL = sSQL & "WHERE Form = " & gsSQLString(sForm) & " "
        sSQL = sSQL & "AND CultureKey = " & gsSQLString(sCultureKey) & " "

        objResultData = goData.oAppData.oGetQueryData(sSQL)
        If Not objResultData Is Nothing Then
            objResultSet.AddRange(objResultData.Rows.Cast(Of Object).Select(Function(row)
                                                                                Return New ResourceSettings() With {.Aktiv = CType(row("Aktiv"), Boolean),
                                                                                                        .Form = row("Form").ToString,
                                                                                                        .PropertyName = row("Property").ToString,
                                                                                                        .Value = row("Value").ToString}
                                                                            End Function).ToList)
        End If
        Return objResultSet

    End Function

    ''' <summary>
    ''' Returns the stored Value only when a matching row exists and Aktiv is true; in every other
    ''' case it returns sDefault. When the query runs and finds no row, a row holding sDefault is
    ''' inserted. Without databases, nothing is queried or inserted.
    ''' </summary>
    Public Function gsGetResourceString(ByVal sForm As String, ByVal sProperty As String, ByVal sCulture As String, ByVal sDefault As String) As String
        Dim sReturn As String = sDefault
        Dim sSQL As String
        Dim oResult As DataTable = Nothing

        sSQL = "SELECT * FROM SYS_SprachenControls "
        sSQL = sSQL & "WHERE Form = " & gsSQLString(sForm) & " "
        sSQL = sSQL & "AND CultureKey = " & gsSQLString(sCulture) & " "
        sSQL = sSQL & "AND Property = " & gsSQLString(sProperty)

        If Not goData Is Nothing Then
            If goData.oDatabases.Count > 0 Then
                oResult = goData.oAppData.oGetQueryData(sSQL)
            End If
        End If

        If Not oResult Is Nothing Then

            If oResult.Rows.Count > 0 Then
                ' A null Aktiv counts as false through Nz and gnBoolToInt(False).
                If gbIntToBool(CInt(Nz(oResult.Rows(0)("Aktiv"), gnBoolToInt(False)))) Then
                    'Return the string
                    Return CStr(Nz(oResult.Rows(0)("Value"), sDefault))
                End If
            Else
                ' The insert is wrapped in IF NOT EXISTS so it does not add a second row for the
                ' same form, culture and property.
                sSQL = "IF NOT EXISTS ("
                sSQL += "SELECT * FROM SYS_SprachenControls WHERE "
                sSQL = sSQL & "Form = " & gsSQLString(sForm) & " "
                sSQL = sSQL & "AND CultureKey = " & gsSQLString(sCulture) & " "
                sSQL = sSQL & "AND Property = " & gsSQLString(sProperty) & ") "

                sSQL += "INSERT INTO SYS_SprachenControls (Form, Property, CultureKey, Value) VALUES ("
                sSQL = sSQL & gsSQLString(sForm) & ", "
                sSQL = sSQL & gsSQLString(sProperty) & ", "
                sSQL = sSQL & gsSQLString(sCulture) & ", "
                sSQL = sSQL & gsSQLString(sDefault) & ")"

                goData.oAppData.bExecSQL(sSQL)
            End If
        End If

        Return sReturn

    End Function
End Class
