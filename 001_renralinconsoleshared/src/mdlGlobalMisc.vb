Imports bravovel.globals.[shared].Database
Imports bravovel.globals.[shared].Misc

Public Module mdlGlobalMisc

#Region " Messageboxes "

    <Obsolete("Verwenden sie, wenn überhaupt, die neue Messagebox goDisplayMessagebox.")>
    Public Function goMessageBox(ByVal title As String, ByVal message As String) As System.Windows.Forms.DialogResult
        ' All three overloads pass empty strings for the two extra text parameters of
        ' goDisplayMessagebox. This form adds an OK button and no icon.
        Return mdlGlobalMessagebox.goDisplayMessagebox(title, "", message, "", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.None)
    End Function

    <Obsolete("Verwenden sie, wenn überhaupt, die neue Messagebox goDisplayMessagebox.")>
    Public Function goMessageBox(ByVal title As String, ByVal message As String, _
                ByVal buttons As System.Windows.Forms.MessageBoxButtons) As System.Windows.Forms.DialogResult
        Return mdlGlobalMessagebox.goDisplayMessagebox(title, "", message, "", buttons, System.Windows.Forms.MessageBoxIcon.None)
    End Function

    <Obsolete("Verwenden sie, wenn überhaupt, die neue Messagebox goDisplayMessagebox.")>
    Public Function goMessageBox(ByVal title As String, ByVal message As String, _
                ByVal buttons As System.Windows.Forms.MessageBoxButtons, _
                ByVal icon As System.Windows.Forms.MessageBoxIcon) As System.Windows.Forms.DialogResult
        Return mdlGlobalMessagebox.goDisplayMessagebox(title, "", message, "", buttons, icon)
    End Function

#End Region

#Region " Eingabefelder mit Maskierung "

#Region " List Box Hilfsfunktionen "

    ''' <summary>
    ''' Prüft ob ein Eintrag in der ListBox vorhanden ist
    ''' </summary>
    Public Function gbContains(ByVal listBox As ListBox, ByVal item As clsListItem) As Boolean
        ' An entry matches only when both ItemText and ItemData are equal. Entries that are not
        ' clsListItem are ignored.
        Return listBox.Items.OfType(Of clsListItem).Any(Function(i) i.ItemText = item.ItemText AndAlso i.ItemData.Equals(item.ItemData))
    End Function

    ''' <summary>
    ''' Prüft ob ein Eintrag in der ListBox vorhanden ist
    ''' </summary>
    ''' <param name="listbox">Die WinListBox</param>
    ''' <param name="id">Der zu überprüfende Eintrag in itemdata</param>
    ''' <history>
    ''' 2008-38 Erstmalig implementiert
    ''' </history>
    Public Function gbContains(ByVal listbox As ListBox, ByVal id As Long) As Boolean
        ' Builds the candidate IDs. A clsListItem contributes its ItemData, and any other entry is
        ' used as it is. Only values InternalExtensions.IsNumber accepts are converted with
        ' Convert.ToInt64, so plain numeric entries and clsListItem entries are searched alike.
        Dim ItemIDs() As Long = listbox.Items.Cast(Of Object) _
                                          .Select(Function(item) If(TypeOf item Is clsListItem, CObj(DirectCast(item, clsListItem).ItemData), item)) _
                                          .Where(Function(item) InternalExtensions.IsNumber(item)) _
                                          .Select(Function(item) Convert.ToInt64(item)) _
                                          .ToArray()

        Return ItemIDs.Contains(id)
    End Function

#End Region

#End Region

#Region " Zeiteinheiten "

    ''' <summary>
    ''' Wandelt eine Zeiteinheit in Minuten um.
    ''' </summary>
    Public Function gnCalculateMinutes(ByVal time As Double, ByVal baseChar As Char, ByVal hoursPerDay As Integer) As Double
        ' The unit letter ignores case: t or d means days of hoursPerDay hours, s or h means
        ' hours, m means minutes. Example: 1.5 days at 8 hours per day give 1.5 * 60 * 8 = 720
        ' minutes. Any other letter yields 0.
        Select Case baseChar.ToString.ToLower
            Case "t", "d"
                Return time * 60 * hoursPerDay
            Case "s", "h"
                Return time * 60
            Case "m"
                Return time
            Case Else
        End Select

        Return 0
    End Function

    ''' <summary>
    ''' Formatiert die Dauer in der übergebenen Einheit (normalerweise aus der Benutzereinstellung).
    ''' </summary>
    ''' <param name="minutes">Zeitwert in Minuten.</param>
    ''' <param name="baseChar">Einheit (standardmäßig Minuten).</param>
    ''' <param name="hoursPerDay">Anzahl der Stunden pro Tag</param>
    Public Function gnFormatDauer(ByVal minutes As Double, Optional ByVal baseChar As Char = "m"c, Optional ByVal hoursPerDay As Integer = 8) As Double
        ' Inverse of gnCalculateMinutes: 720 minutes in unit d at 8 hours per day give 720 / 60 /
        ' 8 = 1.5. With hoursPerDay 0 and a day unit, the Double division gives Infinity, or NaN
        ' for 0 minutes. Unknown units give 0.
        Select Case baseChar.ToString.ToLower
            Case "t", "d"
                Return minutes / 60 / hoursPerDay
            Case "s", "h"
                Return minutes / 60
            Case "m"
                Return minutes
            Case Else
        End Select

        Return 0
    End Function

    ''' <summary>
    ''' Analysiert den Dauer-String und erwartet normalerweise 
    ''' </summary>
    Public Function gbParseDauer(ByRef value As String, Optional ByVal baseChar As Char = "m"c, Optional ByVal hoursPerDay As Integer = 8) As Boolean
        ' On success, value is replaced by the normalized amount in the base unit. On failure it
        ' stays as entered and False is returned.
        Dim parseResult As String = ParseTimeSpanString(value, baseChar, hoursPerDay)

        ' Ergebnis zurückgeben aber Ursprungswert für den Fall
        ' keines gültigen Ergebnisses NICHT löschen.
        If Not String.IsNullOrWhiteSpace(parseResult) Then
            value = parseResult
        End If

        Return Not String.IsNullOrWhiteSpace(parseResult)
    End Function

    Private Function ParseTimeSpanString(ByVal value As String, ByVal baseChar As Char, ByVal hoursPerDay As Integer) As String
        ' Valider baseChar und valide Zeichenfolge?
        If Not IsTimeDescriptor(baseChar) OrElse Not IsTimeSpanString(value, baseChar) Then Return Nothing
        ' Day units need hoursPerDay, so zero is rejected when either the text or the base unit
        ' contains d or t. This also keeps the final day conversion from dividing by zero.
        If hoursPerDay = 0 AndAlso InternalExtensions.ContainsAny((value & baseChar).ToLower(), New String() {"d", "t"}) Then Return Nothing

        ' Zeichenfolge in den standardisierten Stil umwandeln
        Dim result = value.ToLower().Replace(".", ",").Replace(" ", String.Empty)

        ' Nur Zahl?
        If InternalExtensions.IsNumber(result) Then Return Convert.ToDouble(result).ToString("f2")
        ' A trailing number without a unit gets the base unit, e.g. 1d2h30 with base m becomes
        ' 1d2h30m.
        If Not IsTimeDescriptor(result.Last) Then result &= Char.ToLower(baseChar)

        ' Zeichenfolge verarbeiten bis zum Stringende
        Dim resultValue As New TimeSpan
        Do
            ' Each pass cuts off the text up to and including the next unit letter and adds its
            ' value as seconds. Tracing 1d2h30m at 8 hours per day: 1d adds 28800 s, 2h adds 7200
            ' s and 30m adds 1800 s, 37800 s in total.
            Dim endIndex = result.IndexOfAny("dtmsh".ToCharArray) + 1
            Dim subStr = result.Substring(0, endIndex)
            result = result.Substring(endIndex)

            Dim activeToken = subStr.Last.ToString
            Dim activeValue = Convert.ToDouble(InternalExtensions.SkipLast(subStr, 1))

            Select Case activeToken
                Case "d", "t"
                    ' Convert.ToInt32 rounds each part to whole seconds before it is added, so
                    ' fractions of a second are lost per part, not on the total.
                    resultValue = resultValue.Add(New TimeSpan(0, 0, Convert.ToInt32(activeValue * hoursPerDay * 3600)))
                Case "h", "s"
                    resultValue = resultValue.Add(New TimeSpan(0, 0, Convert.ToInt32(activeValue * 3600)))
                Case "m"
                    resultValue = resultValue.Add(New TimeSpan(0, 0, Convert.ToInt32(activeValue * 60)))
            End Select
        Loop While result <> String.Empty

        ' Ergebnis zurückgeben
        Select Case baseChar.ToString.ToLower
            ' The total is expressed in the base unit. 37800 s is 10.5 hours, so base d at 8 hours
            ' per day gives 1.31, base h gives 10.50 and base m gives 630.
            Case "d", "t"
                Return (resultValue.TotalHours / hoursPerDay).ToString("f2")
            Case "h", "s"
                Return resultValue.TotalHours.ToString("f2")
            Case "m"
                ' CInt rounds the minute total to a whole number, using banker's rounding for
                ' exact halves.
                Return CInt(resultValue.TotalMinutes).ToString
            Case Else
        End Select

        ' Not reached for a base unit accepted above. An empty result counts as failure in
        ' gbParseDauer.
        Return String.Empty
    End Function

    Private Function IsTimeSpanString(ByVal value As String, ByVal baseChar As Char) As Boolean
        ' Ist es ein Standard-String für eine TimeSpan?
        If String.IsNullOrWhiteSpace(value) Then Return False

        ' Normalisieren und Zahl übrig lassen
        Dim normalized = value.ToLower().Replace(".", ",").Replace(" ", String.Empty)
        ' Strips the unit letters and commas. What remains must be a number for
        ' InternalExtensions.IsNumber.
        Dim digitsOnly = InternalExtensions.ReplaceAll(normalized.ToLower(), New String() {"d", "t", "m", "s", "h", ","}, String.Empty)
        If Not InternalExtensions.IsNumber(digitsOnly) Then Return False

        ' Alle Stellen haben eine Zahl und eine maximal einen String davor?
        If Not IsTimeDescriptor(normalized.Last) Then normalized &= baseChar
        ' After the base unit is appended where needed, the text is split at unit letters and
        ' commas, and the piece after the last separator is dropped. Every remaining piece must be
        ' non-empty, so each unit letter or comma must follow a number. Example: h5 becomes h5m,
        ' splits into an empty piece and 5, and is rejected. 1,5h gives 1 and 5 and passes.
        Dim numberParts = InternalExtensions.SkipLast(normalized.Split(New String() {"d", "t", "m", "s", "h", ","}, StringSplitOptions.None), 1)
        Return numberParts.All(Function(s) Not String.IsNullOrWhiteSpace(s))
    End Function

    Private Function IsTimeDescriptor(ByVal toEvaluate As Char) As Boolean
        ' Lowercases through a string, so upper-case unit letters are accepted as well.
        toEvaluate = toEvaluate.ToString().ToLower.First
        Return toEvaluate = "t"c OrElse _
                            toEvaluate = "d"c OrElse _
                            toEvaluate = "h"c OrElse _
                            toEvaluate = "m"c OrElse _
                            toEvaluate = "s"c
    End Function

#End Region

#Region " Input Box "
    ''' <summary>
    ''' Eigene InputBox
    ''' </summary>
    ''' <param name="sPrompt">die Beschriftung des Textfeldes</param>
    ''' <param name="sTitel">Titel des Formulars</param>
    ''' <param name="sDefaultResponse">Vorgabewert</param>
    ''' <param name="sCancelValue">Rückgabewert bei Abbruch</param>
    ''' <param name="nXPos">horizontale Position</param>
    ''' <param name="nYPos">vertikale Position</param>
    ''' <history>
    ''' 08.09.2008 - Abfrage Standardwert bei Abbruch hinzugefügt <br/>
    ''' </history>
    Public Function gsInputBox(ByVal sPrompt As String, _
                               Optional ByVal sTitel As String = "", _
                               Optional ByVal sDefaultResponse As String = "", _
                               Optional ByVal sCancelValue As String = "", _
                               Optional ByVal nXPos As Integer = -1, _
                               Optional ByVal nYPos As Integer = -1) As String

        ' The shorter overloads fill in defaults and forward to the full overload: null input
        ' allowed and -1 lines unless given.
        Return gsInputBox(sPrompt, True, -1, sTitel, sDefaultResponse, sCancelValue, nXPos, nYPos)
    End Function

    Public Function gsInputBox(ByVal sPrompt As String, _
                                ByVal bAllowNull As Boolean, _
                                Optional ByVal sTitel As String = "", _
                                Optional ByVal sDefaultResponse As String = "", _
                                Optional ByVal sCancelValue As String = "", _
                                Optional ByVal nXPos As Integer = -1, _
                                Optional ByVal nYPos As Integer = -1) As String

        Return gsInputBox(sPrompt, bAllowNull, -1, sTitel, sDefaultResponse, sCancelValue, nXPos, nYPos)
    End Function

    Public Function gsInputBox(ByVal sPrompt As String, _
                               ByVal nLines As Integer, _
                               Optional ByVal sTitel As String = "", _
                               Optional ByVal sDefaultResponse As String = "", _
                               Optional ByVal sCancelValue As String = "", _
                               Optional ByVal nXPos As Integer = -1, _
                               Optional ByVal nYPos As Integer = -1) As String

        Return gsInputBox(sPrompt, True, nLines, sTitel, sDefaultResponse, sCancelValue, nXPos, nYPos)
    End Function

    Public Function gsInputBox(ByVal sPrompt As String, _
                               ByVal bAllowNull As Boolean, _
                               ByVal nLines As Integer, _
                               Optional ByVal sTitel As String = "", _
                               Optional ByVal [default] As String = "", _
                               Optional ByVal sCancelValue As String = "", _
                               Optional ByVal nXPos As Integer = -1, _
                               Optional ByVal nYPos As Integer = -1) As String

        Dim sAnswer As String
        ' Position, null handling and line count are handed to the form's constructor. The title
        ' is set on this same instance before the Using block takes it over.
        Dim form As New frmInputBox(nXPos, nYPos, bAllowNull, nLines)

        form.Text = sTitel

        ' Using disposes the dialog once its text has been read.
        Using oForm As frmInputBox = form
            oForm.lblCaption.Text = sPrompt
            oForm.txtInput.Text = [default]

            ' Only an OK result takes the typed text. Any other dialog result uses sCancelValue.
            If oForm.ShowDialog() = DialogResult.OK Then
                sAnswer = oForm.txtInput.Text
            Else
                sAnswer = sCancelValue
            End If

            ' Wenn keine Eingabe vorhanden ist, setze den Standardwert!
            If sAnswer = "" Then
                sAnswer = [default]
            End If
        End Using

        Return sAnswer
    End Function

#End Region

End Module
