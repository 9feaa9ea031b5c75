' Shows time-tracking entries from DAT_Zeiterfassung in an Infragistics grid and lets the user
' add, edit and delete them. Each constructor calls one ReSet overload. ReSet stores the scope
' (one record of a class, a whole class with an optional joined object table, or one user), shows
' or hides columns, and calls the matching mEinlesenDaten overload. That overload builds a TimeID
' query, and mEinlesen turns each row into a clsZeiteintrag that mInsertTimeData copies into
' udsZeiten. Add, edit and delete run through clsZeiteintrag dialogs and save or delete calls, and
' raise cancelable Before events and After events for a host. After such a change, only the grid
' rows concerned are updated rather than the whole list being reloaded.
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinDataSource

Imports bravovel.globals.[shared].Broker
Imports bravovel.globals.[shared].Controls
Imports bravovel.globals.[shared].Database
Imports bravovel.globals.[shared].Misc

Imports renralin.framework

Public Class frmZeiten

    ''' <summary>
    ''' Raised only after bSave or bDelete succeeds, with the clsZeiteintrag as sender.
    ''' </summary>
    Public Event AfterSave(Sender As Object)
    Public Event AfterDelete(Sender As Object)

    Public Event BeforeOpen(Sender As Object)
    ''' <summary>
    ''' Raised after the dialog is confirmed and before saving; setting Cancel drops the entry
    ''' without saving it or showing a message.
    ''' </summary>
    Public Event BeforeSave(Sender As Object, e As BeforeSaveEventArgs)
    Public Event BeforeDelete(Sender As Object, e As BeforeDeleteEventArgs)

    'Texte zum Nachrüsten
    Private msMsgZeitNeu As String = "Bitte geben Sie die neue Zeit ein:"
    ''' <summary>
    ''' Prompt for the edit dialog; unlike the other three texts it has no property.
    ''' </summary>
    Private msMsgZeitEdit As String = "Bitte geben Sie die Zeit ein:"
    Private msMsgZeitLoeschen As String = "Soll der Zeiteintrag wirklich gelöscht werden?"
    Private msMsgZeitFehler As String = "Beim Speichern des Zeiteintrags ist ein Fehler aufgetreten"

    ''' <summary>
    ''' Scope fields written by every ReSet overload; an empty msObjectTable means no join and no
    ''' object text lookup.
    ''' </summary>
    Private msObjectClass As String
    Private msObjectTable As String
    Private msObjectIDField As String
    Private msObjectTextField As String
    Private msObjectClause As String

    ''' <summary>
    ''' Set to -1 in the class-wide and user views; Add is enabled only when this is above 0.
    ''' </summary>
    Private mlObjectID As Long
    Private mlUserID As Long
    ''' <summary>
    ''' True only in the per-user view, where the grid layout is left at its defaults.
    ''' </summary>
    Private mbUserView As Boolean

    ''' <summary>
    ''' Scopes the list to one record; an lUserID of 0 drops the user filter and shows every user's
    ''' entries.
    ''' </summary>
    Public Sub New(sObjektKlasse As String, lObjektID As Long, lUserID As Long)
        MyBase.New

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        ReSet(sObjektKlasse, lObjektID, lUserID)

        AbkapselungExtensions.Translate(Me)
    End Sub

    ''' <summary>
    ''' Lists all entries of a class, optionally joined to an object table so each row can show the
    ''' object's text.
    ''' </summary>
    Public Sub New(sObjektKlasse As String, Optional sObjektTabelle As String = "", Optional sObjektIDFeld As String = "", Optional sObjektTextField As String = "", Optional sObjektClause As String = "")
        MyBase.New

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        ReSet(sObjektKlasse, sObjektTabelle, sObjektIDFeld, sObjektTextField, sObjektClause)
        cmdAddTime.Enabled = False 'Hinzufügen ist nicht möglich, da keine ObjektID bekannt ist

        AbkapselungExtensions.Translate(Me)
    End Sub

    ''' <summary>
    ''' Lists one user's entries across all classes, newest first.
    ''' </summary>
    Public Sub New(lUserID As Long)
        MyBase.New

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        ReSet(lUserID)

        AbkapselungExtensions.Translate(Me)
    End Sub

    Public Property sMessageZeitNeu() As String
        Get
            Return msMsgZeitNeu
        End Get
        Set(ByVal sNewMessage As String)
            msMsgZeitNeu = sNewMessage
        End Set
    End Property

    Public Property sMessageZeitLoeschen() As String
        Get
            Return msMsgZeitLoeschen
        End Get
        Set(ByVal sNewMessage As String)
            msMsgZeitLoeschen = sNewMessage
        End Set
    End Property

    Public Property sMessageZeitFehler() As String
        Get
            Return msMsgZeitFehler
        End Get
        Set(ByVal sNewMessage As String)
            msMsgZeitFehler = sNewMessage
        End Set
    End Property

    ''' <summary>
    ''' For example, ObjektID 5 and UserID 0 give "...WHERE ClassID = &lt;quoted class&gt; AND
    ''' ObjectID = 5 ORDER BY StartTime". The class goes through gsSQLString, while the numbers are
    ''' concatenated as they are.
    ''' </summary>
    Private Sub mEinlesenDaten(sObjectClass As String, lObjektID As Long, lUserID As Long)
        Dim sQry As String

        sQry = "SELECT TimeID FROM DAT_Zeiterfassung WHERE "

        sQry &= "ClassID = " & gsSQLString(sObjectClass) & " "
        sQry &= "AND ObjectID = " & lObjektID & " "
        If lUserID <> 0 Then
            sQry &= "AND UserID = " & lUserID & " "
        End If

        sQry &= "ORDER BY StartTime"

        mEinlesen(sQry)
    End Sub

    ''' <summary>
    ''' The INNER JOIN also drops entries whose ObjectID has no row in the object table.
    ''' msObjectClause is appended as raw SQL, so it can use the Z and O aliases.
    ''' </summary>
    Private Sub mEinlesenDaten(sObjectClass As String)
        Dim sQry As String

        sQry = "SELECT Z.TimeID FROM DAT_Zeiterfassung Z "

        If msObjectTable <> "" Then
            sQry &= "INNER JOIN " & msObjectTable & " O ON "
            sQry &= "Z.ObjectID = O." & msObjectIDField & " "
        End If

        sQry &= "WHERE Z.ClassID = " & gsSQLString(sObjectClass) & " "

        If msObjectClause <> "" Then
            sQry &= "AND " & msObjectClause & " "
        End If

        sQry &= "ORDER BY Z.StartTime"

        mEinlesen(sQry)
    End Sub

    ''' <summary>
    ''' Sorted by StartTime descending, so the newest entries come first.
    ''' </summary>
    Private Sub mEinlesenDaten(lUserID As Long)
        Dim sQry As String

        sQry = "SELECT TimeID FROM DAT_Zeiterfassung "
        sQry &= "WHERE UserID = " & lUserID & " "

        sQry &= "ORDER BY StartTime DESC"

        mEinlesen(sQry)
    End Sub

    ''' <summary>
    ''' Clearing first lets a repeated ReSet replace the rows instead of adding to them. Each TimeID
    ''' is reloaded as its own clsZeiteintrag, and a Nothing result leaves the grid empty.
    ''' </summary>
    Private Sub mEinlesen(sQry As String)
        Dim dtData As DataTable
        Dim drData As DataRow
        Dim oZeit As clsZeiteintrag

        udsZeiten.Rows.Clear()

        dtData = goData.oAppData.oGetQueryData(sQry)

        If dtData IsNot Nothing Then
            For Each drData In dtData.Rows
                oZeit = New clsZeiteintrag(CLng(drData("TimeID")))
                mInsertTimeData(oZeit)
            Next drData
        End If

        'Reihenfolge der Abfrage (nach StartTime) beibehalten.
        ugZeiten.DisplayLayout.Bands(0).Columns("StartTime").SortIndicator = SortIndicator.None
    End Sub

    Private Sub cmdAddTime_Click(sender As Object, e As EventArgs) Handles cmdAddTime.Click
        mAddTime()
    End Sub

    ''' <summary>
    ''' A new entry takes the form's class and object ID but the logged-in user from goUserData, not
    ''' mlUserID. The dialog starts with no times, a duration of -1 and an empty memo.
    ''' </summary>
    Private Sub mAddTime()
        Dim oZeit As clsZeiteintrag
        Dim oBeforeSaveArg As New BeforeSaveEventArgs

        oZeit = New clsZeiteintrag(msObjectClass, mlObjectID, goUserData.UserID)

        RaiseEvent BeforeOpen(oZeit)

        ' Nothing happens if the dialog is not confirmed.
        If oZeit.ExecuteDialog(msMsgZeitNeu, Nothing, Nothing, -1, "") = True Then 'Dialog zum Erfassen ausführen

            RaiseEvent BeforeSave(oZeit, oBeforeSaveArg)

            If oBeforeSaveArg.Cancel Then
                Exit Sub
            End If

            If oZeit.bSave Then
                ' The row is appended at the end, so it can sit outside the StartTime order of the
                ' loaded rows.
                mInsertTimeData(oZeit)

                'Weitere Funktionen, die nach dem Speichern benötigt werden könnten
                RaiseEvent AfterSave(oZeit)
            Else
                MessageBox.Show(msMsgZeitFehler)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Adds a row only for a valid entry. When an object table is set, an object without a text
    ''' also counts as invalid, so the entry is silently left out of the grid.
    ''' </summary>
    Private Sub mInsertTimeData(oZeit As clsZeiteintrag)
        Dim oUltraDataRow As UltraDataRow
        Dim sObjekt As String = ""
        Dim bValid As Boolean

        bValid = oZeit.bValid

        If msObjectTable <> "" Then
            ' The ID is concatenated into the lookup condition; the ?. and If turn a Nothing
            ' result into "", which then marks the row invalid.
            sObjekt = If(goData.oAppData.oLookup(msObjectTextField, msObjectTable, msObjectIDField & " = " & oZeit.lObjectID, "")?.ToString(), "")
            If sObjekt = "" Then
                bValid = False
            End If
        End If

        If bValid Then
            oUltraDataRow = udsZeiten.Rows.Add
            oUltraDataRow("TimeID") = oZeit.lTimeID
            oUltraDataRow("ClassID") = oZeit.sClassID
            oUltraDataRow("ObjectID") = oZeit.lObjectID
            oUltraDataRow("UserID") = oZeit.lUserId
            oUltraDataRow("ClassDescription") = oZeit.sClassDescription

            If oZeit.dtStart Is Nothing Then
                oUltraDataRow("StartTime") = Nothing
            Else
                ' Times are stored as text in day.month.year hours:minutes form, so seconds are
                ' dropped.
                oUltraDataRow("StartTime") = CDate(oZeit.dtStart).ToString("dd.MM.yyyy HH:mm")
            End If
            If oZeit.dtEnde Is Nothing Then
                oUltraDataRow("StopTime") = Nothing
            Else
                oUltraDataRow("StopTime") = CDate(oZeit.dtEnde).ToString("dd.MM.yyyy HH:mm")
            End If
            ' A duration of zero or less shows as an empty cell.
            If oZeit.nDauer > 0 Then
                oUltraDataRow("Duration") = oZeit.nDauer
            Else
                oUltraDataRow("Duration") = Nothing
            End If

            oUltraDataRow("Memo") = oZeit.sMemo

            If msObjectTable <> "" Then
                oUltraDataRow("Objekt") = sObjekt
            End If
            ' Filled on every row even when the Benutzer column is hidden; Nz gives "" for an
            ' unknown user.
            oUltraDataRow("Benutzer") = Nz(goData.oAppData.oLookup("UserName", "SYS_Users", "UserID = " & oZeit.lUserId, ""), "")

            oZeit = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Refreshes only the time, duration and memo cells. The class, object and user cells keep
    ''' their loaded values, and an invalid entry leaves the row unchanged.
    ''' </summary>
    Private Sub mUpdateTimeData(oUltraRow As UltraDataRow, oZeit As clsZeiteintrag)
        If oZeit.bValid Then
            If oZeit.dtStart Is Nothing Then
                oUltraRow("StartTime") = Nothing
            Else
                oUltraRow("StartTime") = CDate(oZeit.dtStart).ToString("dd.MM.yyyy HH:mm")
            End If
            If oZeit.dtEnde Is Nothing Then
                oUltraRow("StopTime") = Nothing
            Else
                oUltraRow("StopTime") = CDate(oZeit.dtEnde).ToString("dd.MM.yyyy HH:mm")
            End If
            If oZeit.nDauer > 0 Then
                oUltraRow("Duration") = oZeit.nDauer
            Else
                oUltraRow("Duration") = Nothing
            End If


            oUltraRow("Memo") = oZeit.sMemo
        End If
    End Sub

    ''' <summary>
    ''' Compares the first column of each row with the TimeID; if several rows match, the last one
    ''' is removed, and if none match nothing changes.
    ''' </summary>
    Private Sub mDelete(oZeit As clsZeiteintrag)
        Dim iIndexDoc As Integer = -1
        Dim oUltraRow As UltraDataRow

        For Each oUltraRow In udsZeiten.Rows.OfType(Of UltraDataRow)()
            If oUltraRow(0) = oZeit.lTimeID Then
                iIndexDoc = udsZeiten.Rows.IndexOf(oUltraRow)
            End If
        Next

        If iIndexDoc >= 0 Then
            udsZeiten.Rows.RemoveAt(iIndexDoc)
        End If
    End Sub

    ''' <summary>
    ''' Runs only outside the per-user view, so that view keeps the ClassDescription column and the
    ''' default memo width.
    ''' </summary>
    Private Sub ugZeiten_InitializeLayout(sender As Object, e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles ugZeiten.InitializeLayout
        Dim oLayout As UltraGridLayout

        If Not mbUserView Then
            oLayout = e.Layout

            'Einstellungen für Bearbeiten über DoWith vornehmen.
            With oLayout
                .Bands(0).Columns("ClassDescription").Hidden = True
                .Bands(0).Columns("Memo").Width = 400
            End With

            'Die relevanten ObjectReferences freigeben.
            oLayout = Nothing
        End If
    End Sub

    Private Sub ugZeiten_AfterSelectChange(sender As Object, e As AfterSelectChangeEventArgs) Handles ugZeiten.AfterSelectChange
        ' Edit and delete are usable only while a row is selected.
        cmdEditTime.Enabled = ugZeiten.Selected.Rows.Count > 0
        cmdDelTime.Enabled = cmdEditTime.Enabled
    End Sub

    Private Sub cmdDelTime_Click(sender As Object, e As EventArgs) Handles cmdDelTime.Click
        Dim oBeforeDeleteArg As New BeforeDeleteEventArgs

        ' Because OrElse short-circuits, the confirmation is asked only when a row is selected;
        ' any answer but Yes aborts.
        If ugZeiten.Selected.Rows.Count = 0 OrElse MessageBox.Show(msMsgZeitLoeschen, Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Exit Sub

        ' Reloads the entry by the TimeID of the first selected row before raising BeforeDelete.
        Dim oZeit As New clsZeiteintrag(CLng(ugZeiten.Selected.Rows(0).Cells("TimeID").Value))
        RaiseEvent BeforeDelete(oZeit, oBeforeDeleteArg)
        If oBeforeDeleteArg.Cancel Then Exit Sub

        ' The grid row is removed only when bDelete succeeds; a failed delete shows no message,
        ' unlike a failed save.
        If oZeit.bDelete Then
            mDelete(oZeit)
            RaiseEvent AfterDelete(oZeit)
        End If
    End Sub

    Private Sub cmdEditTime_Click(sender As Object, e As EventArgs) Handles cmdEditTime.Click
        If ugZeiten.Selected.Rows.Count > 0 Then
            mEditData(ugZeiten.Selected.Rows(0))
        End If
    End Sub

    ''' <summary>
    ''' Double-clicking opens the editor even while the Edit button is disabled.
    ''' </summary>
    Private Sub ugZeiten_DoubleClickRow(sender As Object, e As DoubleClickRowEventArgs) Handles ugZeiten.DoubleClickRow
        If Not e.Row Is Nothing Then
            mEditData(e.Row)
        End If
    End Sub

    ''' <summary>
    ''' Reloads the entry so the dialog is pre-filled with its stored start, end, duration and memo.
    ''' </summary>
    Private Sub mEditData(oRow As UltraGridRow)
        Dim oZeit As clsZeiteintrag
        Dim oUltraDataRow As UltraDataRow
        Dim oBeforeSaveArg As New BeforeSaveEventArgs

        If Not oRow Is Nothing Then
            oZeit = New clsZeiteintrag(CLng(oRow.Cells("TimeID").Value))

            RaiseEvent BeforeOpen(oZeit)

            If oZeit.ExecuteDialog(msMsgZeitEdit, oZeit.dtStart, oZeit.dtEnde, oZeit.nDauer, oZeit.sMemo) = True Then 'Dialog zum Bearbeiten ausführen

                RaiseEvent BeforeSave(oZeit, oBeforeSaveArg)

                If oBeforeSaveArg.Cancel Then
                    Exit Sub
                End If

                If oZeit.bSave Then
                    ' Maps the grid row to its data source row through ListIndex, which assumes
                    ' both share the same row order.
                    oUltraDataRow = udsZeiten.Rows(oRow.ListIndex)
                    mUpdateTimeData(oUltraDataRow, oZeit)

                    'Weitere Funktionen, die nach dem Speichern benötigt werden könnten
                    RaiseEvent AfterSave(oZeit)
                Else
                    MessageBox.Show(msMsgZeitFehler)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Lets a host trigger Add only while the button state allows it.
    ''' </summary>
    Public Sub gAddTime()
        If cmdAddTime.Enabled Then
            mAddTime()
        End If
    End Sub

    ''' <summary>
    ''' Single-record view: hides the Objekt and Benutzer columns and enables Add only for a record
    ''' ID above 0.
    ''' </summary>
    Public Sub ReSet(sObjektKlasse As String, lObjektID As Long, lUserID As Long)

        msObjectClass = sObjektKlasse
        msObjectTable = ""
        msObjectTextField = ""
        msObjectIDField = ""
        msObjectClause = ""

        ugZeiten.DisplayLayout.Bands(0).Columns("Objekt").Hidden = True
        ugZeiten.DisplayLayout.Bands(0).Columns("Benutzer").Hidden = True

        mlObjectID = lObjektID
        mlUserID = lUserID

        mbUserView = False

        mEinlesenDaten(msObjectClass, mlObjectID, lUserID)

        cmdAddTime.Enabled = lObjektID > 0
    End Sub

    ''' <summary>
    ''' Class-wide view: the object table is used only when both its ID field and text field are
    ''' given.
    ''' </summary>
    Public Sub ReSet(sObjektKlasse As String, Optional sObjektTabelle As String = "", Optional sObjektIDFeld As String = "", Optional sObjektTextField As String = "", Optional sObjektClause As String = "")

        msObjectClass = sObjektKlasse
        msObjectTable = sObjektTabelle
        msObjectTextField = sObjektTextField
        msObjectIDField = sObjektIDFeld
        msObjectClause = sObjektClause

        ' Without both field names, no join or lookup is made, and the Objekt and Benutzer columns
        ' stay hidden.
        If msObjectIDField = "" Or msObjectTextField = "" Then
            msObjectTable = ""
        End If

        ugZeiten.DisplayLayout.Bands(0).Columns("Objekt").Hidden = (msObjectTable = "")
        ugZeiten.DisplayLayout.Bands(0).Columns("Benutzer").Hidden = (msObjectTable = "")

        mlObjectID = -1
        mlUserID = -1

        mbUserView = False

        mEinlesenDaten(msObjectClass)

        cmdAddTime.Enabled = False
    End Sub

    ''' <summary>
    ''' Per-user view: hides PanelBottom and keeps Add disabled, since no class or record is known.
    ''' </summary>
    Public Sub ReSet(lUserID As Long)

        msObjectClass = ""
        msObjectTable = ""
        msObjectTextField = ""
        msObjectIDField = ""
        msObjectClause = ""

        ugZeiten.DisplayLayout.Bands(0).Columns("Objekt").Hidden = True
        ugZeiten.DisplayLayout.Bands(0).Columns("Benutzer").Hidden = True

        mlObjectID = -1
        mlUserID = lUserID

        mbUserView = True

        PanelBottom.Visible = False

        mEinlesenDaten(mlUserID)

        cmdAddTime.Enabled = False
    End Sub

    ''' <summary>
    ''' Edit and Delete follow bEnable without checking the selection; the next selection change
    ''' sets them again from the selection.
    ''' </summary>
    Public Sub gEnableButtons(ByVal bEnable As Boolean)
        cmdEditTime.Enabled = bEnable
        ' Even when enabling, Add needs a class and a record ID above 0.
        cmdAddTime.Enabled = bEnable And (msObjectClass <> "" And mlObjectID > 0)
        cmdDelTime.Enabled = bEnable
    End Sub

End Class
