' Holds one time entry of the table DAT_Zeiterfassung in memory and writes it back. An instance
' either loads an existing row by its ID or starts as a new entry built from class ID, object ID,
' user and optional start, stop and duration. gStart, gStop and ExecuteDialog fill the times, and
' the Before events let handlers cancel those steps and saving. bSave chooses between an INSERT
' and one of two UPDATE statements and builds each as an SQL string from the fields. The fields
' _start and _ende are Objects that hold either Nothing or a Date, and a duration of 0 stands for
' no duration in every query and in bIsOpen.
Imports renralin.console.[shared].Extensions
Imports renralin.framework
Imports bravovel.globals.[shared]
Imports bravovel.globals.[shared].Database.mdlGlobalDatabase

Public Class clsZeiteintrag

#Region "Class Members"

	''' <summary>
	''' An ID of 0 or less marks an entry that is not stored yet, so bSave inserts it;
	''' GetInsertQuery assigns the real ID.
	''' </summary>
	Private _timeID As Long
	Private _classID As String
	Private _objectID As Long
	''' <summary>
	''' Nothing means unset. Any value that is not a Date is written as NULL by
	''' GetSQLDateValueFromInternalValue.
	''' </summary>
	Private _start As Object
	Private _ende As Object
	''' <summary>
	''' 0.0 doubles as "no duration": the save queries write NULL for it, and LoadData turns a NULL
	''' back into 0.
	''' </summary>
	Private _dauer As Double
	Private _memo As String
	Private _erstellt As Date
	Private _letzte As Date

	''' <summary>
	''' Only the nDauer and sMemo setters set this flag; LoadData and a successful bSave clear it.
	''' </summary>
	Private _changed As Boolean
	''' <summary>
	''' Becomes true after a successful LoadData or bSave; the constructors for new entries leave it
	''' false.
	''' </summary>
	Private _valid As Boolean

	Private _userID As Long

#End Region

#Region "Events"

    Public Event AfterSave(ByVal Sender As Object)
    Public Event AfterStart(ByVal Sender As Object)
    Public Event AfterStop(ByVal Sender As Object)
    Public Event AfterOpen(ByVal Sender As Object)

    Public Event BeforeSave(ByVal Sender As Object, ByVal e As BeforeSaveEventArgs)
    Public Event BeforeStart(ByVal Sender As Object, ByVal e As BeforeStartEventArgs)
    Public Event BeforeStop(ByVal Sender As Object, ByVal e As BeforeStopEventArgs)

#End Region

#Region "Properties"
    ReadOnly Property sClassID As String
        Get
            Return _classID
        End Get
    End Property

    ReadOnly Property lTimeID As Long
        Get
            Return _timeID
        End Get
    End Property

    ReadOnly Property lObjectID As Long
        Get
            Return _objectID
        End Get
    End Property

    ReadOnly Property lUserId As Long
        Get
            Return _userID
        End Get
    End Property

    ''' <summary>
    ''' Queried anew on each read: the Value from APP_Gruppen whose GroupName is KlasseBezeichnung
    ''' and whose Item is the class ID, with both quoted by gsSQLString.
    ''' </summary>
    ReadOnly Property sClassDescription As String
        Get
            Return goData.oAppData.oLookup("Value", "APP_Gruppen",
                                     "GroupName = " & "KlasseBezeichnung".gsSQLString() &
                                     " AND Item = " & _classID.gsSQLString(), "").ToString()
        End Get
    End Property

    ReadOnly Property dtStart As Object
        Get
            Return _start
        End Get
    End Property

    ReadOnly Property dtEnde As Object
        Get
            Return _ende
        End Get
    End Property

    ReadOnly Property dtErstellt As Object
        Get
            Return _erstellt
        End Get
    End Property

    ReadOnly Property dtLetzteAenderung As Object
        Get
            Return _letzte
        End Get
    End Property

    ReadOnly Property bChanged As Boolean
        Get
            Return _changed
        End Get
    End Property

    ''' <summary>
    ''' A running entry has a start but no stop and no duration. For example, start set, ende
    ''' Nothing and dauer 0 gives True, and after gStop(1.5) dauer is 1.5, so it gives False.
    ''' </summary>
    ReadOnly Property bIsOpen As Boolean
        Get
            Return (_start IsNot Nothing AndAlso _ende Is Nothing AndAlso _dauer = 0.0)
        End Get
    End Property

    ReadOnly Property bValid As Boolean
        Get
            Return (_valid)
        End Get
    End Property

    Public Property nDauer As Double
        Get
            Return _dauer
        End Get
        Set(ByVal value As Double)
            _dauer = value
            _changed = True
        End Set
    End Property

    Public Property sMemo As String
        Get
            Return _memo
        End Get
        Set(ByVal value As String)
            _memo = value
            _changed = True
        End Set
    End Property
    ''' <summary>
    ''' Written into inserts and both updates; LoadData reads a NULL OrderID as 0.
    ''' </summary>
    Public Property OrderID As Integer

#End Region

#Region "Constructors"

    ''' <summary>
    ''' Loads the stored row; bValid then tells whether the row was found and every field could be
    ''' read.
    ''' </summary>
    Public Sub New(ByVal timeID As Long)
        ClearData()
        _valid = LoadData(timeID)

        RaiseEvent AfterOpen(Me)

    End Sub

    ''' <summary>
    ''' The new entry keeps _timeID 0, so its first bSave runs an INSERT.
    ''' </summary>
    Public Sub New(ByVal classID As String, ByVal objectID As Long, ByVal userID As Long)
        ClearData()

        _classID = classID
        _objectID = objectID
        _userID = userID

        RaiseEvent AfterOpen(Me)
    End Sub

    Public Sub New(ByVal classID As String, ByVal objectID As Long, ByVal userID As Long, ByVal start As Date)
        ClearData()

        _classID = classID
        _objectID = objectID
        _userID = userID

        _start = start

        RaiseEvent AfterOpen(Me)
    End Sub

    Public Sub New(ByVal classID As String, ByVal objectID As Long, ByVal userID As Long, ByVal start As Date,
                   ByVal ende As Date)
        ClearData()

        _classID = classID
        _objectID = objectID
        _userID = userID

        _start = start
        _ende = ende

        RaiseEvent AfterOpen(Me)
    End Sub

    ''' <summary>
    ''' Describes a closed entry through start plus duration; the stop time stays Nothing and is
    ''' stored as NULL.
    ''' </summary>
    Public Sub New(ByVal classID As String, ByVal objectID As Long, ByVal userID As Long, ByVal start As Date,
                   ByVal dauer As Double)
        ClearData()

        _classID = classID
        _objectID = objectID
        _userID = userID

        _start = start
        _dauer = dauer

        RaiseEvent AfterOpen(Me)
    End Sub

    Public Sub New(ByVal classID As String, ByVal objectID As Long, ByVal userID As Long, ByVal start As Date,
                   ByVal ende As Date, ByVal dauer As Double)
        ClearData()

        _classID = classID
        _objectID = objectID
        _userID = userID
        _start = start
        _ende = ende
        _dauer = dauer

        RaiseEvent AfterOpen(Me)
    End Sub

#End Region

#Region "Methods"

    Public Sub gStart()
        gStart(DateTime.Now)
    End Sub

    ''' <summary>
    ''' BeforeStart handlers can set Cancel, and then _start stays unchanged and AfterStart is not
    ''' raised. The stop time and the duration are not touched.
    ''' </summary>
    Public Sub gStart(ByVal start As DateTime)
        Dim args As New BeforeStartEventArgs(start)
        RaiseEvent BeforeStart(Me, args)
        If Not args.Cancel Then
            _start = start

            RaiseEvent AfterStart(Me)
        End If
    End Sub

    Public Sub gStop()
        gStop(DateTime.Now)
    End Sub

    ''' <summary>
    ''' Sets only the stop time. A duration set earlier stays as it is, and both values are saved.
    ''' </summary>
    Public Sub gStop(ByVal dtEnde As DateTime)
        Dim args As New BeforeStopEventArgs(dtEnde)
        RaiseEvent BeforeStop(Me, args)
        If Not args.Cancel Then
            _ende = dtEnde

            RaiseEvent AfterStop(Me)
        End If

    End Sub

    ''' <summary>
    ''' Closes the entry through the duration instead of a stop time. gStop(0.0) leaves bIsOpen
    ''' true, because 0 counts as no duration.
    ''' </summary>
    Public Sub gStop(ByVal nDauer As Double)
        Dim args As New BeforeStopEventArgs(nDauer)
        RaiseEvent BeforeStop(Me, args)
        If Not args.Cancel Then
            _dauer = nDauer

            RaiseEvent AfterStop(Me)
        End If
    End Sub

	''' <summary>
	''' The dialog starts from the passed values, not from the fields. The fields are overwritten
	''' only when the user confirms with OK; otherwise the function returns False and the entry
	''' stays unchanged.
	''' </summary>
	Public Function ExecuteDialog(ByVal caption As String, Optional ByVal start As Object = Nothing, Optional ByVal [stop] As Object = Nothing,
								  Optional ByVal dauer As Double = -1, Optional ByVal memo As String = "") As Boolean

		Dim dlg As New frmZeitenEintragen(start, [stop], dauer, memo)
		dlg.lblCaption.Text = caption
		If dlg.ShowDialog <> DialogResult.OK Then Return False

		Try
			_start = dlg.dtStartzeit
			_ende = dlg.dtStopzeit
			_dauer = dlg.nDauer
			_memo = dlg.sMemo
			Return True
		Catch ex As Exception
			Throw
		End Try

	End Function

	<Obsolete("Ab renralin.console.shared 4.0.2016.4 bitte die Funktion 'ExecuteDialog' verwenden.")>
	Public Function bExceuteDialog(ByVal caption As String, Optional ByVal start As Object = Nothing, Optional ByVal [stop] As Object = Nothing,
			   Optional ByVal dauer As Double = -1, Optional ByVal memo As String = "") As Boolean

		' Kept only as a forward to ExecuteDialog, with the same arguments and result.
		Return ExecuteDialog(caption, start, [stop], dauer, memo)

	End Function

	Public Function bSave() As Boolean
		Return bSave(Nothing)
	End Function

    ''' <summary>
    ''' Fetches the new TimeID through glGetTAN before building the string, so _timeID is already
    ''' positive when the INSERT runs. Erstellt and LetzteAenderung get the same timestamp, and
    ''' UserID comes from goUserData, not from _userID.
    ''' </summary>
    Private Function GetInsertQuery() As String

        Dim ErstelltUndAenderung As Date

        ErstelltUndAenderung = Date.Now()

        _timeID = glGetTAN("DAT_Zeiterfassung")

        Dim sqlStr As String
        sqlStr = "INSERT INTO DAT_Zeiterfassung ("
        sqlStr = sqlStr & "TimeID, ClassID, ObjectID, StartTime, StopTime, Duration, Memo, Erstellt, "
        sqlStr = sqlStr & "LetzteAenderung, UserID,OrderID) VALUES ("
        sqlStr = sqlStr & _timeID & ", "
        sqlStr = sqlStr & _classID.gsSQLString & ", "
        sqlStr = sqlStr & _objectID & ", "
        sqlStr = sqlStr & GetSQLDateValueFromInternalValue(_start) & ", "

        If _ende Is Nothing Then
            sqlStr = sqlStr & "NULL, "
        Else
            sqlStr = sqlStr & GetSQLDateValueFromInternalValue(_ende) & ", "
        End If

        ' A zero duration is stored as NULL, so loading it again gives 0 and the entry keeps its
        ' open or closed state.
        If _dauer = 0.0 Then
            sqlStr = sqlStr & "NULL, "
        Else
            sqlStr = sqlStr & bravovel.globals.[shared].Database.gsFormatSQLNumString(_dauer) & ", "
        End If

        sqlStr = sqlStr & _memo.gsSQLString() & ", "
        sqlStr = sqlStr & ErstelltUndAenderung.gsSQLDateTimeString() & ", "
        sqlStr = sqlStr & ErstelltUndAenderung.gsSQLDateTimeString() & ", "
        sqlStr = sqlStr & goUserData.UserID & ", "
        sqlStr = sqlStr & OrderID & ")"

        Return sqlStr
    End Function

    ''' <summary>
    ''' Turns Nothing or any non-Date value into the literal NULL and formats a Date with
    ''' ToSQLDateTimeString.
    ''' </summary>
    Private Function GetSQLDateValueFromInternalValue(ByVal value As Object) As String
        If value Is Nothing OrElse Not TypeOf (value) Is Date Then
            Return "NULL"
        Else

            Dim dateValue As Date
            dateValue = value
            Return dateValue.ToSQLDateTimeString()
        End If
    End Function

    ''' <summary>
    ''' The WHERE clause also needs the row's UserID to equal the current user, so this statement
    ''' changes only the user's own rows and never rewrites UserID.
    ''' </summary>
    Private Function GetUpdateQueryNoPermission() As String
        Dim sqlStr As String

        sqlStr = "UPDATE DAT_Zeiterfassung SET "
        sqlStr = sqlStr & "ClassID = " & _classID.gsSQLString & ", "
        sqlStr = sqlStr & "ObjectID = " & _objectID & ", "
        sqlStr = sqlStr & "StartTime = " & GetSQLDateValueFromInternalValue(_start) & ", "
        sqlStr = sqlStr & "StopTime = " & GetSQLDateValueFromInternalValue(_ende) & ", "

        If _dauer = 0.0 Then
            sqlStr = sqlStr & "Duration = " & "NULL, "
        Else
            sqlStr = sqlStr & "Duration = " & bravovel.globals.[shared].Database.gsFormatSQLNumString(_dauer) & ", "
        End If

        sqlStr = sqlStr & "Memo = " & _memo.gsSQLString & ", "
        sqlStr = sqlStr & "LetzteAenderung = " & Date.Now.ToSQLDateTimeString & ","
        sqlStr = sqlStr & "OrderID = " & OrderID & " "

        sqlStr = sqlStr & " WHERE TimeID = " & _timeID & " AND UserID = " & goUserData.UserID
        Return sqlStr
    End Function

    ''' <summary>
    ''' Matches the row by TimeID alone and sets UserID to the current user, so a permitted user
    ''' takes over another user's entry when saving it.
    ''' </summary>
    Private Function GetUpdateQuerySMCPermission() As String
        Dim sqlStr As String

        sqlStr = "UPDATE DAT_Zeiterfassung SET "
        sqlStr = sqlStr & "ClassID = " & _classID.gsSQLString & ", "
        sqlStr = sqlStr & "ObjectID = " & _objectID & ", "
        sqlStr = sqlStr & "StartTime = " & GetSQLDateValueFromInternalValue(_start) & ", "

        If _ende Is Nothing Then
            sqlStr = sqlStr & "StopTime = " & "NULL, "
        Else
            sqlStr = sqlStr & "StopTime = " & GetSQLDateValueFromInternalValue(_ende) & ", "
        End If


        If _dauer = 0.0 Then
            sqlStr = sqlStr & "Duration = " & "NULL, "
        Else
            sqlStr = sqlStr & "Duration = " & bravovel.globals.[shared].Database.gsFormatSQLNumString(_dauer) & ", "
        End If

        sqlStr = sqlStr & "Memo = " & _memo.gsSQLString & ", "
        sqlStr = sqlStr & "LetzteAenderung = " & Date.Now.ToSQLDateTimeString & ","
        sqlStr = sqlStr & "OrderID = " & OrderID & ", "
        sqlStr = sqlStr & "UserID = " & goUserData.UserID

        sqlStr = sqlStr & " WHERE TimeID = " & _timeID
        Return sqlStr
    End Function

    ''' <summary>
    ''' The flow is: find the permission, raise BeforeSave, build the INSERT or UPDATE, run it with
    ''' or without the transaction, report a failure in a message box, and on success reset the
    ''' flags and raise AfterSave. The permission is read before BeforeSave, so a cancelled save
    ''' still queries the table and the registry.
    ''' </summary>
    Public Function bSave(ByVal oTrans As Common.DbTransaction) As Boolean
        Dim args As New BeforeSaveEventArgs
        Dim sqlStr As String
        Dim smcPermission As Boolean
        Dim smcTableExists As Boolean

        'Abbruch wenn Event args.Cancel = True
        Dim SMCAction As String

        smcPermission = False
        ' The per-user registry flag is read only when the table SMC_Settings exists; without the
        ' table the update always uses the own-rows form.
        smcTableExists = goData.oAppData.bExistsTable("SMC_Settings")

        If smcTableExists Then
            SMCAction = gsGetRegistry("0\*\System\Support\", "DarfSMCEintragungenÄndern\" & goUserData.UserID.ToString(), "0")

            ' Any registry value other than "0" grants the permission, so "1" and any other text
            ' both give True.
            smcPermission = (If(SMCAction = "0", 0, 1) <> 0)
        End If

        RaiseEvent BeforeSave(Me, args)

        If args.Cancel Then Return False

        ' Captured before GetInsertQuery runs, because that call makes _timeID positive; a later
        ' check could no longer tell an insert from an update.
        Dim bNew As Boolean = (_timeID <= 0)
        If _timeID > 0 Then

            If smcTableExists AndAlso smcPermission Then
                sqlStr = GetUpdateQuerySMCPermission
            Else
                sqlStr = GetUpdateQueryNoPermission()
            End If
        Else
            sqlStr = GetInsertQuery()
        End If

        ' bExecSQL receives this exception object to report the error text that the message box
        ' shows.
        Dim ex As New Exception
        Dim bOK As Boolean
        If oTrans Is Nothing Then
            bOK = goData.oAppData.bExecSQL(sqlStr, ex)
        Else
            bOK = goData.oAppData.bExecSQL(sqlStr, ex, oTrans)
        End If

        If Not bOK Then
            MessageBox.Show(ex.Message, "Achtung",
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' A failed insert leaves the entry new, so saving again inserts it.
            If bNew Then _timeID = 0
        End If

        ' Only a successful statement clears bChanged, makes bValid true and raises AfterSave; on
        ' failure the function returns False and keeps the flags.
        If bOK Then
            _changed = False
            _valid = True
            RaiseEvent AfterSave(Me)
        End If
        Return bOK
    End Function

    ''' <summary>
    ''' Runs as a parameterized statement on the current TimeID. It raises no events and resets no
    ''' fields, so the object keeps its ID afterwards.
    ''' </summary>
    Public Function bDelete() As Boolean
        Dim oParam As Common.DbParameter = goData.oAppData.oDatabaseInterface.oCreateParamter
        oParam.ParameterName = "@TimeID"
        oParam.Value = _timeID
        Return goData.oAppData.bExecSQL("DELETE FROM DAT_Zeiterfassung WHERE TimeID = @TimeID", {oParam}, Nothing)
    End Function

    Public Shared Function dtGetLastOpen() As clsZeiteintrag
        Dim sqlStr As String

        ' This is not filtered by user, so it returns the most recently started open entry of
        ' anyone. As with bIsOpen, an entry stopped by a duration is closed.
        sqlStr = "SELECT TOP 1 TimeID FROM DAT_Zeiterfassung WHERE StopTime IS NULL AND Duration IS NULL ORDER BY StartTime DESC"
        ' The scalar query falls back to 0 when no row matches, and the check below turns that
        ' into Nothing.
        Dim TimeID As Integer = goData.oAppData.oExecScalar(sqlStr, 0)

        If TimeID <= 0 Then Return Nothing

        ' Returns the entry only if its row loaded completely.
        Dim z As New clsZeiteintrag(TimeID)
        Return If(z.bValid, z, Nothing)
    End Function

    ''' <summary>
    ''' Finds the latest-started entry on the calendar day of startDatum, whoever it belongs to. It
    ''' returns Nothing when that day has no entries, the stop time when it falls on the same day,
    ''' and DateTime.MinValue otherwise. For example, if entries start at 8:00 and 13:00 and the
    ''' second stops at 15:30, the result is 15:30 on that day. If that entry runs past midnight, or
    ''' has no stop time, the result is MinValue.
    ''' </summary>
    Public Shared Function dtGetNextFreeTime(startDatum As Date) As Object

        Dim sqlStr As String

        ' The day is matched by comparing DatePart values for day, month and year, so the time of
        ' startDatum plays no part.
        sqlStr = String.Format("SELECT TOP 1 StopTime FROM {0} WHERE " &
                               "DatePart(dd, StartTime) = {1} AND " &
                               "DatePart(mm, StartTime) = {2} AND " &
                               "DatePart(yyyy, StartTime) = {3} ORDER BY StartTime DESC",
                               "DAT_Zeiterfassung", startDatum.Day, startDatum.Month, startDatum.Year)

        Using dt As DataTable = goData.oAppData.oGetQueryData(sqlStr)
            If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return Nothing

            Dim freestartDatum As Date
            ' A NULL StopTime becomes DateTime.MinValue. A stop on the day of startDatum is
            ' returned with its time, the end of the latest entry.
            freestartDatum = dt.Rows(0).Field(Of DateTime?)("StopTime").GetValueOrDefault

            If freestartDatum.Date = startDatum.Date Then Return freestartDatum
        End Using

        Return New DateTime

    End Function

    Public Function iCollission() As Integer

        Return 0

    End Function

    ''' <summary>
    ''' Reads every column of the row with typed Field calls. A NULL or a different type in TimeID
    ''' or ObjectID throws, and the Catch then returns False, possibly with some fields already
    ''' overwritten.
    ''' </summary>
    Private Function LoadData(ByVal lID As Long) As Boolean

        Dim sqlStr As String
        sqlStr = "SELECT TimeID, ClassID, ObjectID, StartTime, StopTime, Duration, Memo, Erstellt, LetzteAenderung, UserID, OrderID"
        sqlStr = sqlStr & " FROM DAT_Zeiterfassung "
        sqlStr = sqlStr & "WHERE TimeID = " & lID

        Using dt As DataTable = goData.oAppData.oGetQueryData(sqlStr)

            If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return False

            Dim row As DataRow = dt.Rows(0)

            Try
                _timeID = row.Field(Of Integer)("TimeID")
                _classID = row.Field(Of String)("ClassID")
                _objectID = row.Field(Of Integer)("ObjectID")
                ' NULL start and duration become DateTime.MinValue and 0; a NULL stop time stays
                ' Nothing, so the entry is still running.
                _start = row.Field(Of DateTime?)("StartTime").GetValueOrDefault
                _ende = row.Field(Of DateTime?)("StopTime")
                _dauer = row.Field(Of Double?)("Duration").GetValueOrDefault
                _memo = row.Field(Of String)("Memo")
                _erstellt = row.Field(Of DateTime?)("Erstellt").GetValueOrDefault
                _letzte = row.Field(Of DateTime?)("LetzteAenderung").GetValueOrDefault
                _userID = row.Field(Of Integer?)("UserID").GetValueOrDefault
                OrderID = row.Field(Of Integer?)("OrderID").GetValueOrDefault
                _changed = False

                Return True
            Catch ex As Exception
                Return False
            End Try

        End Using

    End Function

    ''' <summary>
    ''' Puts every field back to the state of an unsaved, unchanged entry, with its times unset, so
    ''' that each constructor starts from the same base.
    ''' </summary>
    Private Sub ClearData()
        _timeID = 0
        _userID = 0
        _classID = ""
        _objectID = 0
        _start = Nothing
        _ende = Nothing
        _dauer = 0.0
        _memo = ""
        _erstellt = Nothing
        _letzte = Nothing

        _changed = False
        _valid = False
    End Sub

#End Region

End Class
