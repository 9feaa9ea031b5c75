Imports System.Windows.Forms
Imports System.IO
Imports renralin.console.shared
Imports renralin.console.shared.ExceptionHandling
Imports Xunit

Namespace Forms

    ''' <summary>The small dialogs of part 001, each opened by the code that calls it.</summary>
    Public Class DialogTests
        Inherits FormsTest

        <Fact>
        Public Sub InputBox_ReturnsTheTypedAnswer_OrTheCancelValue()
            ' OnDialog only arms a polling timer, so the handler has to be in place before
            ' gsInputBox is called; the modal loop of gsInputBox keeps pumping the messages that
            ' let the timer find the box and answer it.
            OnDialog("frmInputBox", Function(f)
                                        Assert.Equal("Ihr Kürzel?", AllControls(f).OfType(Of Label).Single().Text)
                                        AllControls(f).OfType(Of TextBox).Single().Text = "TN"
                                        f.AcceptButton.PerformClick()
                                        Return True
                                    End Function)
            Assert.Equal("TN", gsInputBox("Ihr Kürzel?", False, "Kürzel", "xx", "-"))

            OnDialog("frmInputBox", Function(f)
                                        f.CancelButton.PerformClick()
                                        Return True
                                    End Function)
            ' Cancelling returns the last argument, so a caller can tell a cancel apart from any
            ' typed answer.
            Assert.Equal("-", gsInputBox("Ihr Kürzel?", False, "Kürzel", "xx", "-"))
        End Sub

        <Fact>
        Public Sub RadioSelect_GivesTheIndexOfTheChosenOption()
            ' The dialog is built before its handler is armed; Execute shows it modally and
            ' returns the zero-based index of the chosen option, so choosing the third option
            ' gives 2, and the first option starts out checked.
            Dim oDialog As New frmRadioSelectDialog(New String() {"Nur den Verweis", "Alles", "Nicht löschen"})
            OnDialog("frmRadioSelectDialog", Function(f)
                                                 Dim aoOptions = AllControls(f).OfType(Of RadioButton).ToArray()
                                                 Assert.Equal(3, aoOptions.Length)
                                                 Assert.True(aoOptions(0).Checked)
                                                 aoOptions(2).PerformClick()
                                                 oFind(Of Button)(f, "cmdOK").PerformClick()
                                                 Return True
                                             End Function)
            Assert.Equal(2, oDialog.Execute())
        End Sub

        <Fact>
        Public Sub Promotion_ListsEachCodeOnce()
            ' Filled inside the handler, which runs while ShowPromotionInfo is still showing its
            ' form, and read only after that call returns.
            Dim sShown As String = Nothing
            OnDialog("frmPromotion", Function(f)
                                         sShown = oFind(Of Control)(f, "txtPromoCodes").Text
                                         oFind(Of Button)(f, "cmdClose").PerformClick()
                                         Return True
                                     End Function)
            ' Only the values count: ab1 and AB1 become a single code once they are upper-cased,
            ' and the codes are joined with a comma, giving AB1,XY.
            ShowPromotionInfo(New Dictionary(Of String, String) From {{"a", "ab1"}, {"b", "AB1"}, {"c", "xy"}})
            Assert.Equal("AB1,XY", sShown)
        End Sub

        <Fact>
        Public Sub ErrorDisplay_ShowsTheError_AndSendsAReport()
            Dim lsMessages As New List(Of String)
            OnDialog("frmErrorDisplay", Function(f)
                                            Assert.Equal("Fehler", f.Text)
                                            Assert.Equal("Es ging schief.", oFind(Of Control)(f, "lblErrorText").Text)
                                            Assert.Equal("Exception Message: kaputt", oFind(Of Control)(f, "txtErrorMessage").Text)
                                            ' The sender's handler is armed only once the error
                                            ' form is up, and the message-box answer only just
                                            ' before cmdSend, so each of them waits for the dialog
                                            ' that follows the previous step.
                                            OnDialog("frmErrorSender", Function(s)
                                                                           oFind(Of TextBox)(s, "txtName").Text = "Test Nutzer"
                                                                           AnswerMessage("OK", lsMessages)
                                                                           oFind(Of Button)(s, "cmdSend").PerformClick()
                                                                           Return True
                                                                       End Function)
                                            ' SimpleButton2 is pressed first so that the sender
                                            ' dialog handled above can run before SimpleButton1 is
                                            ' pressed.
                                            oFind(Of Button)(f, "SimpleButton2").PerformClick()
                                            oFind(Of Button)(f, "SimpleButton1").PerformClick()
                                            Return True
                                        End Function)
            ' The assertions inside the handlers run while the error form is shown; one kept
            ' message shows that the report path reached its confirmation.
            ExceptionHandler.ShowExceptionForm(New ErrorInfo("Fehler", "Es ging schief.", "Exception Message: kaputt"))
            ' Sent, or kept in a file when the bug tracker can't be reached.
            Assert.Single(lsMessages)
        End Sub

    End Class

End Namespace
