' Dialog for entering or editing one time entry: a start date and time, an optional end date and
' time, a duration in minutes or hours, and a memo. The constructor fills the editors. Each leave,
' close-up, check or unit change then calls mAnzeigeZeitspanne to rebuild the summary label from
' the current editor values. dtStopzeit, mAnzeigeZeitspanne and mbCalcZeitraum share one end rule:
' with chkDatumEnde checked the end date is taken as given, otherwise an end earlier than the
' start rolls over to the next day. Callers read dtStartzeit, dtStopzeit, nDauer and sMemo once
' the Closing check has accepted an OK result.
Imports Belrevex.Interfaces
Imports renralin.console.[shared].clsZeiteintrag
Public Class frmZeitenEintragen

    ''' <summary>
    ''' Start and end are Object so that Nothing can mean no value. A date before the editor's
    ''' MinValue is ignored, leaving that date and time pair as the designer set it. nDauer is shown
    ''' only when positive, and it lands in the default unit, minutes, which matches what the nDauer
    ''' property returns.
    ''' </summary>
    Public Sub New(Optional ByVal dtStart As Object = Nothing, _
                           Optional ByVal dtEnde As Object = Nothing, _
                           Optional ByVal nDauer As Double = 0, _
                           Optional ByVal sMemo As String = "")


        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' The item values "0" and "1" are the unit codes tested by txtDauer_Leave, mbCalcZeitraum
        ' and cboEinheit_SelectionChanged, while nDauer switches on SelectedIndex, so the item
        ' order must stay as it is.
        cboEinheit.Properties.Items.Add("Minuten", "0", -1)
        cboEinheit.Properties.Items.Add("Stunden", "1", -1)
        cboEinheit.SelectedIndex = 0
        If dtStart Is Nothing Then
            uccDatum.EditValue = Nothing
            dteBeginn.EditValue = Nothing
        Else
            If CDate(dtStart).Date >= uccDatum.Properties.MinValue Then
                uccDatum.EditValue = CDate(dtStart).Date
                dteBeginn.EditValue = CDate(dtStart).TimeOfDay
            End If
        End If
        If dtEnde Is Nothing Then
            uccDatumEnde.EditValue = Nothing
            dteEnde.EditValue = Nothing
        Else
            If CDate(dtEnde).Date >= uccDatumEnde.Properties.MinValue Then
                uccDatumEnde.EditValue = CDate(dtEnde).Date
                dteEnde.EditValue = CDate(dtEnde).TimeOfDay
            End If
        End If
        If nDauer > 0 Then txtDauer.EditValue = CDec(nDauer)
        txtMemo.Text = sMemo
        ' Builds the summary label once from the seeded values, since no Leave event has fired
        ' yet.
        mAnzeigeZeitspanne()

    End Sub
    ''' <summary>
    ''' Returns Nothing unless both the date and the time are set; otherwise the date at midnight
    ''' plus the start time span.
    ''' </summary>
    Public ReadOnly Property dtStartzeit() As Object
        Get
            Dim vStartzeit As Object = Nothing
            If uccDatum.EditValue IsNot Nothing And dteBeginn.EditValue IsNot Nothing Then
                vStartzeit = uccDatum.DateTime.Add(dteBeginn.TimeSpan)
            End If
            Return vStartzeit
        End Get

    End Property

    Public ReadOnly Property dtStopzeit() As Object
        Get
            Dim vStopzeit As Object = Nothing
            ' Either the end-date box is checked or an end date is filled in, for example copied
            ' from the start date by the Leave and CloseUp handlers, so the end date editor
            ' supplies the day.
            If chkDatumEnde.Checked = True Or uccDatumEnde.EditValue IsNot Nothing Then
                If uccDatumEnde.EditValue IsNot Nothing And dteEnde.EditValue IsNot Nothing Then
                    vStopzeit = uccDatumEnde.DateTime.Add(dteEnde.TimeSpan)
                    ' With the box unchecked the end date is filled in from the start date, so an
                    ' end before the start still means the next day.
                    If chkDatumEnde.Checked = False And CDate(vStopzeit) < CDate(dtStartzeit) Then vStopzeit = CDate(vStopzeit).AddDays(1)
                Else
                    vStopzeit = Nothing
                End If
            Else
                ' With no end date at all, the end time is placed on the start day. An end time
                ' before the start time, such as a start of 22:00 and an end of 06:00, moves it to
                ' 06:00 on the following day.
                If uccDatum.EditValue IsNot Nothing And dteEnde.EditValue IsNot Nothing Then
                    vStopzeit = uccDatum.DateTime.Add(dteEnde.TimeSpan)
                    If dteEnde.TimeSpan < dteBeginn.TimeSpan Then vStopzeit = CDate(vStopzeit).AddDays(1)
                Else
                    vStopzeit = Nothing
                End If
            End If
            Return vStopzeit
        End Get

    End Property

    ''' <summary>
    ''' Always in minutes, whatever unit is selected: 1.5 with Stunden gives 90, and an empty box
    ''' gives 0.
    ''' </summary>
    Public ReadOnly Property nDauer() As Double
        Get
            Dim nMinuten As Double
            If txtDauer.EditValue IsNot Nothing Then
                Select Case cboEinheit.SelectedIndex
                    Case 0 'Minuten
                        nMinuten = CDbl(txtDauer.EditValue)
                    Case 1 'Stunden
                        nMinuten = CDbl(txtDauer.EditValue) * 60
                End Select
            Else
                nMinuten = 0
            End If
            Return nMinuten
        End Get

    End Property

    Public ReadOnly Property sMemo() As String
        Get
            Return txtMemo.Text
        End Get

    End Property

    Private Sub uccDatum_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles uccDatum.Leave

        ' Fills only an empty start time, so a time the user typed is never overwritten; the time
        ' of day of the suggested value becomes the start time.
        If uccDatum.EditValue IsNot Nothing And dteBeginn.EditValue Is Nothing Then
            Dim d As Object = dtGetNextFreeTime(uccDatum.DateTime)
            If d IsNot Nothing Then dteBeginn.TimeSpan = CDate(d).TimeOfDay
        End If
        ' The disabled end date follows the start date, as after CloseUp.
        If uccDatumEnde.Enabled = False Then uccDatumEnde.DateTime = uccDatum.DateTime
        mAnzeigeZeitspanne()

    End Sub
    Private Sub uccDatumEnde_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles uccDatumEnde.Leave

        mAnzeigeZeitspanne()

    End Sub

    Private Sub dteBeginn_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles dteBeginn.Leave

        mAnzeigeZeitspanne()

    End Sub
    Private Sub dteEnde_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles dteEnde.Leave

        mAnzeigeZeitspanne()

    End Sub

    Private Sub txtDauer_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDauer.Leave

        Dim sEinheit As Char
        ' Unit code "0" (minutes) maps to 'm'. Anything else, including no selection, maps to 'h'.
        ' The result of gbParseDauer only decides whether the warning is shown.
        If cboEinheit.EditValue?.ToString = "0" Then
            sEinheit = "m"c
        Else
            sEinheit = "h"c
        End If
        If gbParseDauer(txtDauer.Text, sEinheit, 8) = False Then belrevex.extensions.devexpress.MessageboxProvider.ShowWarning("Die angegebene Dauer ist ungültig!", "Zeiteintrag bearbeiten")
        mAnzeigeZeitspanne()

    End Sub
    Private Sub txtDauer_ButtonClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles txtDauer.ButtonClick

        ' Text is a property passed ByRef, so Visual Basic writes sValue back into the box: the
        ' computed span, or zero with two decimals when no valid period exists.
        Call mbCalcZeitraum(txtDauer.Text)
        mAnzeigeZeitspanne()

    End Sub
    ''' <summary>
    ''' Rebuilds lblZeiteintrag from the editors without changing them; with no start date or time
    ''' the label is cleared. A same-day 08:00 to 12:00 entry gives the date, then Start: 08:00;
    ''' Ende: 12:00. An overnight entry puts Start: before the date and adds the end date. Numeric
    ''' duration text appends a second line with two decimals and the unit's caption.
    ''' </summary>
    Private Sub mAnzeigeZeitspanne()

        Dim sAnzeige As String = ""
        Dim dtStart As Date?
        Dim dtStop As Date

        If uccDatum.EditValue IsNot Nothing And dteBeginn.EditValue IsNot Nothing Then
            dtStart = uccDatum.DateTime.Add(dteBeginn.TimeSpan)

            ' Without an end time, or with the end-date box checked but empty, only the start date
            ' is shown.
            If dteEnde.EditValue Is Nothing Or (chkDatumEnde.Checked = True And uccDatumEnde.EditValue Is Nothing) Then

                sAnzeige &= "Start: " & dtStart.Value.ToShortDateString

            Else
                ' The same end rule as dtStopzeit, repeated here on plain Date values.
                If chkDatumEnde.Checked = True Or uccDatumEnde.EditValue IsNot Nothing Then
                    dtStop = uccDatumEnde.DateTime.Add(dteEnde.TimeSpan)
                    If chkDatumEnde.Checked = False And dtStop < dtStart.Value Then dtStop = dtStop.AddDays(1)
                Else
                    dtStop = uccDatum.DateTime.Add(dteEnde.TimeSpan)
                    If dteEnde.TimeSpan < dteBeginn.TimeSpan Then dtStop = dtStop.AddDays(1)
                End If
                If dtStart.Value.Date <> dtStop.Date Then sAnzeige &= "Start: "

                sAnzeige &= dtStart.Value.ToShortDateString & " "
                If dtStart.Value.Date = dtStop.Date Then
                    sAnzeige &= " Start: "
                End If
                sAnzeige &= dtStart.Value.ToShortTimeString


                sAnzeige &= "; Ende: "
                If dtStart.Value.Date <> dtStop.Date Then
                    sAnzeige &= dtStop.ToShortDateString
                    sAnzeige &= " " & dtStop.ToShortTimeString
                Else
                    sAnzeige &= dtStop.ToShortTimeString
                End If


            End If
            If IsNumeric(txtDauer.Text) Then
                sAnzeige &= "; " & vbCrLf & "Dauer: " & CDbl(txtDauer.Text).ToString("F") & " " & cboEinheit.Text

            End If

        End If
        lblZeiteintrag.Text = sAnzeige

    End Sub


    Private Sub chkDatumEnde_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkDatumEnde.CheckedChanged

        ' When unchecked, the end date editor is disabled and then overwritten from the start date
        ' on the start editor's Leave or CloseUp.
        uccDatumEnde.Enabled = chkDatumEnde.Checked
        mAnzeigeZeitspanne()

    End Sub
    ''' <summary>
    ''' Returns True only when a complete period exists and it ends after the start. sValue is
    ''' always replaced, with zero when nothing was computed. The span uses the selected unit, so
    ''' 08:00 to 09:30 gives 90.00 in minutes or 1.50 in hours.
    ''' </summary>
    Private Function mbCalcZeitraum(ByRef sValue As String) As Boolean

        Dim nDauer As Double = 0
        Dim bBerechnet As Boolean = False
        Dim dtStart As Date
        Dim dtStop As Date
        If uccDatum.EditValue IsNot Nothing And dteBeginn.EditValue IsNot Nothing Then

            If (dteEnde.EditValue IsNot Nothing And chkDatumEnde.Checked = False) Or _
                (uccDatumEnde.EditValue IsNot DBNull.Value And dteEnde.EditValue IsNot Nothing And chkDatumEnde.Checked = True) Then

                dtStart = uccDatum.DateTime.Add(dteBeginn.TimeSpan)
                If chkDatumEnde.Checked = True Or uccDatumEnde.EditValue IsNot Nothing Then
                    dtStop = uccDatumEnde.DateTime.Add(dteEnde.TimeSpan)
                    If chkDatumEnde.Checked = False And dtStop < dtStart Then dtStop = dtStop.AddDays(1)
                Else
                    dtStop = uccDatum.DateTime.Add(dteEnde.TimeSpan)
                    If dteEnde.TimeSpan < dteBeginn.TimeSpan Then dtStop = dtStop.AddDays(1)
                End If

                ' A zero or negative span, possible with a checked end date before the start,
                ' leaves the result False.
                If dtStart < dtStop Then

                    If cboEinheit.EditValue?.ToString = "0" Then
                        nDauer = dtStop.Subtract(dtStart).TotalMinutes
                    Else
                        nDauer = dtStop.Subtract(dtStart).TotalHours
                    End If

                    bBerechnet = True

                End If

            End If

        End If
        sValue = nDauer.ToString("F")

        Return bBerechnet

    End Function

    Private Sub cboEinheit_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboEinheit.SelectedValueChanged

        Dim nDauer As Double

        ' Converts the typed number as if it were in the other unit: switching to minutes
        ' multiplies by 60 and switching to hours divides by 60, so 90 becomes 1.50.
        If Trim(txtDauer.Text) <> "" And IsNumeric(txtDauer.Text) Then

            If cboEinheit.EditValue.ToString = "0" Then
                nDauer = CDbl(txtDauer.Text) * 60
            Else
                nDauer = CDbl(txtDauer.Text) / 60
            End If

            txtDauer.Text = nDauer.ToString("F")
            mAnzeigeZeitspanne()

        End If

    End Sub

    ''' <summary>
    ''' Runs only for an OK result. The first failing check, in order, sets the message and cancels
    ''' the close, so the dialog stays open.
    ''' </summary>
    Private Sub frmZeitenEintragen_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        Dim sFehler As String = ""

        If Me.DialogResult = System.Windows.Forms.DialogResult.OK Then
            If uccDatum.EditValue Is Nothing Or dteBeginn.EditValue Is Nothing Then
                sFehler = "Sie müssen eine gültige Startzeit eingeben!"

            ElseIf Trim(txtDauer.Text) <> "" And Not IsNumeric(txtDauer.Text) Then
                sFehler = "Die angegebene Dauer ist nicht gültig!"

            ElseIf uccDatumEnde.EditValue Is Nothing And dteEnde.EditValue IsNot Nothing And CDate(dtStopzeit) < CDate(dtStartzeit) Then

                sFehler = "Das angegebene Ende liegt vor dem Beginn!"

            ElseIf uccDatumEnde.EditValue Is Nothing And dteEnde.EditValue IsNot Nothing Then
                ' nDauer is in minutes, so it is compared with the span's TotalMinutes; for 22:00
                ' to 06:00, any value above 480 is rejected.
                If nDauer > CDate(dtStopzeit).Subtract(CDate(dtStartzeit)).TotalMinutes Then
                    sFehler = "Die angegebene Dauer ist größer als der Zeitraum zwischen Start- und Endzeit!"
                End If
            End If

            If sFehler <> "" Then
                e.Cancel = True
                belrevex.extensions.devexpress.MessageboxProvider.ShowWarning(sFehler, "Zeiteintrag bearbeiten")
            End If
        End If

    End Sub
    Private Sub uccDatum_AfterCloseUp(sender As Object, e As EventArgs) Handles uccDatum.CloseUp


        If uccDatum.EditValue IsNot Nothing AndAlso uccDatum.EditValue IsNot Nothing Then
            ' Unlike uccDatum_Leave, any filled start date asks for a next free time, replacing a
            ' start time that is already set.
            Dim d As Object = dtGetNextFreeTime(uccDatum.DateTime)
            If d IsNot Nothing Then dteBeginn.TimeSpan = CDate(d).TimeOfDay
        End If
        ' As in uccDatum_Leave, the disabled end date is kept equal to the start date.
        If uccDatumEnde.Enabled = False Then uccDatumEnde.DateTime = uccDatum.DateTime
        mAnzeigeZeitspanne()


    End Sub

    Private Sub dteBeginn_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles dteBeginn.Enter

        ' Selecting the whole value lets typing replace it rather than insert into it.
        dteBeginn.SelectAll()

    End Sub

    Private Sub dteEnde_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles dteEnde.Enter

        dteEnde.SelectAll()

    End Sub


    ''' <summary>
    ''' Recomputes the duration from start and end, replacing what was typed whenever both are set.
    ''' An incomplete period keeps the typed duration.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SimpleButton1.Click
        Dim sDauer As String = ""
        ' mbCalcZeitraum writes into the local string, so a failed calculation leaves the box
        ' untouched, unlike the ButtonClick path, which resets it to zero.
        If mbCalcZeitraum(sDauer) Then txtDauer.Text = sDauer

        mAnzeigeZeitspanne()

    End Sub

    Private Sub dteBeginn_ButtonClick(ByVal sender As Object, ByVal e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles dteBeginn.ButtonClick, dteEnde.ButtonClick

        ' Shared by both time editors: the glyph button sets the sender to the current time of
        ' day, and other buttons are ignored.
        If e.Button.Kind = DevExpress.XtraEditors.Controls.ButtonPredefines.Glyph Then
            Dim ctrl As DevExpress.XtraEditors.TimeSpanEdit = TryCast(sender, DevExpress.XtraEditors.TimeSpanEdit)
            ctrl.TimeSpan = Date.Now.TimeOfDay
        End If
    End Sub
End Class
