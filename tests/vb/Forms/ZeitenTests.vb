Imports System.Windows.Forms
Imports DevExpress.XtraEditors
Imports renralin.console.shared
Imports renralin.framework
Imports Xunit

Namespace Forms

    ''' <summary>
    ''' Each step runs on one form and one database, in order: the delete part needs the entry that
    ''' was added and edited before it, and the last add relies on the table being empty again.
    ''' </summary>
    Public Class ZeitenTests
        Inherits FormsTest

        ''' <summary>
        ''' The times of one record: an entry added with a typed duration and no end, then edited
        ''' with an end that sets its duration and shown in hours; the list and the table follow.
        ''' </summary>
        <Fact>
        Public Sub Zeiten_ListsAddsAndEditsTheEntriesOfARecord()
            Connect()
            ' Clears every time entry of the class before the form opens, so the grid starts empty
            ' even after earlier runs and the row counts asserted below are exact.
            Assert.True(goData.oAppData.bExecSQL("DELETE FROM DAT_Zeiterfassung WHERE ClassID = 'Kunde'"))
            ' Opens the list of record 7 of class "Kunde"; the lookups below filter the table by
            ' that same class and ObjectID.
            Dim oForm As New frmZeiten("Kunde", 7, 0)
            Show(oForm)
            Dim oGrid = oFind(Of DataGridView)(oForm, "ugZeiten")
            Assert.Equal(0, oGrid.Rows.Count)

            ' The handler is registered before the button that opens the dialog is clicked; it
            ' fills the dialog and confirms it, and returning True lets the click go on.
            OnDialog("frmZeitenEintragen", Function(d)
                                               ' Leaving the empty date keeps both dates empty.
                                               d.ActiveControl = oFind(Of DateEdit)(d, "uccDatum")
                                               ' Moving the focus to the begin field makes the date
                                               ' field run its leave handling while it is still
                                               ' empty.
                                               d.ActiveControl = oFind(Of TimeSpanEdit)(d, "dteBeginn")
                                               Assert.Null(oFind(Of DateEdit)(d, "uccDatumEnde").EditValue)
                                               oFind(Of DateEdit)(d, "uccDatum").EditValue = #2024-03-04#
                                               oFind(Of TimeSpanEdit)(d, "dteBeginn").EditValue = New TimeSpan(9, 0, 0)
                                               ' Only a duration is typed and no end time, so the
                                               ' 45 minutes must come from this field alone; the D
                                               ' suffix gives the Decimal value the spin editor
                                               ' holds.
                                               oFind(Of SpinEdit)(d, "txtDauer").EditValue = 45D
                                               oFind(Of MemoEdit)(d, "txtMemo").Text = "Beratung"
                                               ' SimpleButton1 confirms the dialog and saves the
                                               ' entry; the grid assertions below depend on that
                                               ' save.
                                               oFind(Of Button)(d, "SimpleButton1").PerformClick()
                                               Return True
                                           End Function)
            oFind(Of Button)(oForm, "cmdAddTime").PerformClick()
            Assert.Equal(1, oGrid.Rows.Count)
            ' The three cells are joined with "|" so one assertion checks them together; the start
            ' shows as day.month.year hour:minute.
            Assert.Equal("04.03.2024 09:00|45|Beratung", String.Join("|", {"StartTime", "Duration", "Memo"}.Select(Function(c) oGrid.Rows(0).Cells(c).Value)))
            ' Reads the saved row back from the table, this time also filtered by the current
            ' user, to show that the record was stored with that user's ID.
            Assert.Equal(45.0, CDbl(goData.oAppData.oLookup("Duration", "DAT_Zeiterfassung", "ClassID = 'Kunde' AND ObjectID = 7 AND UserID = " & goUserData.UserID)))

            ' The selected row decides which entry the edit button opens.
            oGrid.Rows(0).Selected = True
            OnDialog("frmZeitenEintragen", Function(d)
                                               Assert.Equal(45.0, CDbl(oFind(Of SpinEdit)(d, "txtDauer").EditValue))
                                               ' An end of 10:30 after a begin of 9:00 gives 90
                                               ' minutes.
                                               oFind(Of TimeSpanEdit)(d, "dteEnde").EditValue = New TimeSpan(10, 30, 0)
                                               ' Stunden shows the same duration in hours; it is saved in minutes.
                                               oFind(Of ImageComboBoxEdit)(d, "cboEinheit").SelectedIndex = 1
                                               ' 0.75 is the 45 minutes already in the field
                                               ' divided by 60; the 90 minutes from the new end
                                               ' appear only in what is saved, as the next
                                               ' assertions show.
                                               Assert.Equal(0.75, CDbl(oFind(Of SpinEdit)(d, "txtDauer").EditValue))
                                               oFind(Of Button)(d, "SimpleButton1").PerformClick()
                                               Return True
                                           End Function)
            oFind(Of Button)(oForm, "cmdEditTime").PerformClick()
            ' 10:30 minus 9:00 is stored as 90, in minutes, although hours were shown when the
            ' dialog was confirmed.
            Assert.Equal("04.03.2024 10:30|90", String.Join("|", {"StopTime", "Duration"}.Select(Function(c) oGrid.Rows(0).Cells(c).Value)))
            Assert.Equal(90.0, CDbl(goData.oAppData.oLookup("Duration", "DAT_Zeiterfassung", "ClassID = 'Kunde' AND ObjectID = 7")))

            ' Delete asks first; BeforeDelete may cancel it.
            Dim lsMessages As New List(Of String)
            Dim bCancel As Boolean = True
            ' The lambda captures the local variable, so changing bCancel later changes what this
            ' same handler answers on the next delete.
            AddHandler oForm.BeforeDelete, Sub(s, e) e.Cancel = bCancel
            ' The confirmation is answered Yes and its text is collected, so the first delete is
            ' cancelled only by the handler and not by the question.
            AnswerMessage("Yes", lsMessages)
            oFind(Of Button)(oForm, "cmdDelTime").PerformClick()
            ' Exactly one message was shown, the form's delete question; the row stays because
            ' BeforeDelete cancelled after the Yes.
            Assert.Equal({oForm.sMessageZeitLoeschen}, lsMessages)
            Assert.Equal(1, oGrid.Rows.Count)
            bCancel = False
            AnswerMessage("Yes")
            oFind(Of Button)(oForm, "cmdDelTime").PerformClick()
            Assert.Equal(0, oGrid.Rows.Count)
            ' Counts the rows in the table, not only in the grid, so the delete must have reached
            ' the database.
            Assert.Equal(0, CInt(goData.oAppData.oLookup("COUNT(*)", "DAT_Zeiterfassung", "ClassID = 'Kunde'")))

            ' Without an end date the end date follows the start date, also when that is entered
            ' again, and an end before the begin falls on the next day.
            OnDialog("frmZeitenEintragen", Function(d)
                                               Dim oDatum = oFind(Of DateEdit)(d, "uccDatum")
                                               ' Two start dates are entered in turn, each followed
                                               ' by leaving the date field; the empty end date must
                                               ' follow the second one and not keep the first.
                                               For Each dtTag In {#2024-03-05#, #2024-03-06#}
                                                   oDatum.EditValue = dtTag
                                                   d.ActiveControl = oDatum
                                                   d.ActiveControl = oFind(Of TimeSpanEdit)(d, "dteBeginn")
                                               Next
                                               oFind(Of TimeSpanEdit)(d, "dteBeginn").EditValue = New TimeSpan(22, 0, 0)
                                               ' 2:00 is before 22:00, so the end moves to the next
                                               ' day: 22:00 to 2:00 is four hours, stored as 240
                                               ' minutes.
                                               oFind(Of TimeSpanEdit)(d, "dteEnde").EditValue = New TimeSpan(2, 0, 0)
                                               oFind(Of Button)(d, "SimpleButton1").PerformClick()
                                               Return True
                                           End Function)
            oFind(Of Button)(oForm, "cmdAddTime").PerformClick()
            ' The end date is one day after the start date, and the duration crosses midnight.
            Assert.Equal("06.03.2024 22:00|07.03.2024 02:00|240", String.Join("|", {"StartTime", "StopTime", "Duration"}.Select(Function(c) oGrid.Rows(0).Cells(c).Value)))
        End Sub

    End Class

End Namespace
