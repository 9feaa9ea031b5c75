Imports renralin.framework
Imports bravovel.globals.shared.Misc
Imports Infragistics.Win.UltraWinProgressBar

Public Module mdlGlobalKalender
    ''' <summary>
    ''' Is the given date a holiday of the given calendar?
    ''' </summary>
    ''' <param name="dtDatum">the date to check</param>
    ''' <param name="nKalender">the calendar to check. With nKalender = 0, the check will success on every calendar</param>
    ''' <returns>True, if the given date is a holiday of the given calendar</returns>
    ''' <remarks>If no calendar is given, the check will success (true), if the given date is a holiday in any calendar.</remarks>
    Public Function gbIstFeiertag(ByVal dtDatum As DateTime, Optional ByVal nKalender As Integer = 0) As Boolean
        'Ist der Tag ein Feiertag?
        Dim sFeiertag As String = ""
        Return mbIstFeiertag(dtDatum, nKalender, sFeiertag)
    End Function

    ''' <summary>
    ''' Get the holiday name of the given date
    ''' </summary>
    ''' <param name="dtDatum">the date to check</param>
    ''' <returns>the holiday name or an empty string</returns>
    ''' <remarks>If the given date is a holiday in more than one holiday list, the function will return only the first holiday name, that will be found</remarks>
    Public Function gsGetFeiertag(ByVal dtDatum As DateTime) As String
        Dim sFeiertag As String = ""
        mbIstFeiertag(dtDatum, 0, sFeiertag)
        Return sFeiertag
    End Function

    ''' <summary>
    ''' Get the holiday name of the given date
    ''' </summary>
    ''' <param name="dtDatum">the date to check</param>
    ''' <param name="nKalender">the calendar ID to check</param>
    ''' <returns>the holiday name or an empty string</returns>
    Public Function gsGetFeiertag(ByVal dtDatum As DateTime, ByVal nKalender As Integer) As String
        Dim sFeiertag As String = ""
        mbIstFeiertag(dtDatum, nKalender, sFeiertag)
        Return sFeiertag
    End Function

    Public Function goFeiertage(ByVal iJahr As Integer) As clsListItem()
        Return goFeiertage(iJahr, 0)
    End Function

    ''' <summary>
    ''' Rechenregel 0 reads Tag and Monat as a fixed date. Rechenregel 1 and 2 read Tag as a day
    ''' offset from Easter Sunday or from first Advent of iJahr. Without a calendar every row
    ''' counts. With one, a row counts only if it is linked to that calendar and the calendar is
    ''' active. The query has no ORDER BY, so results are not sorted by date.
    ''' </summary>
    Public Function goFeiertage(ByVal iJahr As Integer, ByVal nKalender As Integer) As clsListItem()
        'Die Feiertage des Jahres eines bestimmten Kalenders ermitteln
        Dim sSQL As String
        Dim tDataTable As DataTable
        Dim dtFeiertag As DateTime
        Dim aryFeiertage As New ArrayList

        sSQL = "SELECT F.* FROM DAT_Feiertage F "
        If nKalender <> 0 Then
            sSQL &= "INNER JOIN DAT_KalenderFeiertage KF ON "
            sSQL &= "KF.KalenderID = " & nKalender & " "
            sSQL &= "AND KF.FeiertagID = F.FeiertagID "
            sSQL &= "INNER JOIN DAT_Kalender K ON "
            sSQL &= "K.KalenderID = KF.KalenderID "
            sSQL &= "AND K.Aktiv = " & gnBoolToInt(True)
        End If

        tDataTable = goData.oAppData.oGetQueryData(sSQL)

        If Not tDataTable Is Nothing Then
            For Each tDataRow As DataRow In tDataTable.Rows
                Select Case CInt(tDataRow("Rechenregel"))
                    Case 0
                        ' New Date throws for a day that does not exist in iJahr, such as 29
                        ' February in a non-leap year.
                        dtFeiertag = New Date(iJahr, CInt(tDataRow("Monat")), CInt(tDataRow("Tag")))
                    Case 1
                        ' Example: Easter Sunday 2024 is 31.03., so Tag = -2 gives 29.03.2024
                        ' and Tag = 39 gives 09.05.2024.
                        dtFeiertag = gdtGetOstersonntag(iJahr).AddDays(CInt(tDataRow("Tag")))
                    Case 2
                        ' Example: first Advent 2024 is 01.12., so Tag = -11 gives 20.11.2024.
                        dtFeiertag = gdtGetAdvent(iJahr).AddDays(CInt(tDataRow("Tag")))
                End Select

                aryFeiertage.Add(New clsListItem(Nz(tDataRow("Bezeichnung"), "").ToString(), dtFeiertag))
            Next
        End If

        ' Returns an empty array when the query gives Nothing or no rows.
        goFeiertage = CType(aryFeiertage.ToArray(GetType(clsListItem)), clsListItem())
    End Function

    ''' <summary>
    ''' A row named 'Neujahr' is the only sign that the table is already seeded. If that row is
    ''' missing while other rows remain, all rows are inserted again.
    ''' </summary>
    Public Sub EnsureFeiertageCreated()
        Dim bCheck As Boolean = goData.oAppData.oLookup("Bezeichnung", "DAT_Feiertage", "Bezeichnung = 'Neujahr'", "") = ""
        If bCheck Then
            Dim sSQL As String = ""
            ' The INSERT statements are joined without a separator and sent as one batch. Tag
            ' holds a day of month for Rechenregel 0 and a day offset for 1 and 2, and Monat
            ' stays NULL for 1 and 2.
            sSQL = sSQL & "INSERT INTO DAT_Feiertage( Bezeichnung, Bemerkung, Tag, Monat, Rechenregel, Gesetzlich, GanzeTage) VALUES('Neujahr', NULL	,1,	1,	0,	-1,	-1)"
            sSQL = sSQL & "INSERT INTO DAT_Feiertage( Bezeichnung, Bemerkung, Tag, Monat, Rechenregel, Gesetzlich, GanzeTage) VALUES('Karfreitag',	NULL,	-2,	NULL,	1,	-1,	-1)"
            sSQL = sSQL & "INSERT INTO DAT_Feiertage( Bezeichnung, Bemerkung, Tag, Monat, Rechenregel, Gesetzlich, GanzeTage) VALUES('Ostersonntag',	NULL,	0,	NULL,	1,	-1,	-1)"
            sSQL = sSQL & "INSERT INTO DAT_Feiertage( Bezeichnung, Bemerkung, Tag, Monat, Rechenregel, Gesetzlich, GanzeTage) VALUES('Ostermontag',	NULL,	1,	NULL,	1,	-1,	-1)"
            sSQL = sSQL & "INSERT INTO DAT_Feiertage( Bezeichnung, Bemerkung, Tag, Monat, Rechenregel, Gesetzlich, GanzeTage) VALUES('Christi Himmelfahrt',	NULL,	39,	NULL,	1,	-1,	-1)"
            sSQL = sSQL & "INSERT INTO DAT_Feiertage( Bezeichnung, Bemerkung, Tag, Monat, Rechenregel, Gesetzlich, GanzeTage) VALUES('Pfingstsonntag',	NULL,	49,	NULL,	1,	-1,	-1)"
            sSQL = sSQL & "INSERT INTO DAT_Feiertage( Bezeichnung, Bemerkung, Tag, Monat, Rechenregel, Gesetzlich, GanzeTage) VALUES('Pfingstmontag',	NULL,	50,	NULL,	1,	-1,	-1)"
            sSQL = sSQL & "INSERT INTO DAT_Feiertage( Bezeichnung, Bemerkung, Tag, Monat, Rechenregel, Gesetzlich, GanzeTage) VALUES('Tag der Arbeit',	NULL,	1,	5,	0,	-1, -1)"
            sSQL = sSQL & "INSERT INTO DAT_Feiertage( Bezeichnung, Bemerkung, Tag, Monat, Rechenregel, Gesetzlich, GanzeTage) VALUES('Tag der deutschen Einheit',	NULL,	3,	10,	0,	-1,	-1)"
            sSQL = sSQL & "INSERT INTO DAT_Feiertage( Bezeichnung, Bemerkung, Tag, Monat, Rechenregel, Gesetzlich, GanzeTage) VALUES('1. Weihnachtsfeiertag',	NULL,	25,	12,	0,	-1,	-1)"
            sSQL = sSQL & "INSERT INTO DAT_Feiertage( Bezeichnung, Bemerkung, Tag, Monat, Rechenregel, Gesetzlich, GanzeTage) VALUES('2. Weihnachtsfeiertag',	NULL,	26,	12,	0,	-1,	-1)"
            sSQL = sSQL & "INSERT INTO DAT_Feiertage( Bezeichnung, Bemerkung, Tag, Monat, Rechenregel, Gesetzlich, GanzeTage) VALUES('Fronleichnam',	NULL,	60, NULL,	1,	0,	-1)"
            sSQL = sSQL & "INSERT INTO DAT_Feiertage( Bezeichnung, Bemerkung, Tag, Monat, Rechenregel, Gesetzlich, GanzeTage) VALUES('Friedensfest (Stadt Augsburg)',	NULL,	8,	8,	0,	0,	-1)"
            sSQL = sSQL & "INSERT INTO DAT_Feiertage( Bezeichnung, Bemerkung, Tag, Monat, Rechenregel, Gesetzlich, GanzeTage) VALUES('Mariä Himmelfahrt',	NULL,	15,	8,	0,	0,	-1)"
            sSQL = sSQL & "INSERT INTO DAT_Feiertage( Bezeichnung, Bemerkung, Tag, Monat, Rechenregel, Gesetzlich, GanzeTage) VALUES('Reformationstag',	NULL,	31,	10,	0,	0,	-1)"
            sSQL = sSQL & "INSERT INTO DAT_Feiertage( Bezeichnung, Bemerkung, Tag, Monat, Rechenregel, Gesetzlich, GanzeTage) VALUES('Allerheiligen',	NULL,	1,	11,	0,	0,	-1)"
            sSQL = sSQL & "INSERT INTO DAT_Feiertage( Bezeichnung, Bemerkung, Tag, Monat, Rechenregel, Gesetzlich, GanzeTage) VALUES('Buß- und Bettag',	NULL,	-11,	NULL,	2,	0,	-1)"
            sSQL = sSQL & "INSERT INTO DAT_Feiertage( Bezeichnung, Bemerkung, Tag, Monat, Rechenregel, Gesetzlich, GanzeTage) VALUES('Erscheinungsfest /Heilige Drei Könige',	NULL,	6,	1,	0,	-1,	-1)"
            sSQL = sSQL & "INSERT INTO DAT_Feiertage( Bezeichnung, Bemerkung, Tag, Monat, Rechenregel, Gesetzlich, GanzeTage) VALUES('Silvester',	NULL,	31,	12,	0,	0,	0)"

            goData.oAppData.bExecSQL(sSQL)
        End If
    End Sub

    ''' <summary>
    ''' Searches fixed dates first, then Easter offsets, then Advent offsets. The first stage
    ''' with a hit ends the search, and the Bezeichnung of its first row goes to sFeiertag. With
    ''' no hit it returns False and sFeiertag stays empty.
    ''' </summary>
    Private Function mbIstFeiertag(ByVal dtDatum As DateTime, ByVal nKalender As Integer, ByRef sFeiertag As String) As Boolean
        Dim iTag As Integer = dtDatum.Day
        Dim iMonat As Integer = dtDatum.Month
        Dim iJahr As Integer = dtDatum.Year
        Dim nOsterDifferenz As Integer
        Dim tFeiertageTable As DataTable
        Dim sSQL As String
        Dim bFeiertag As Boolean = False

        sFeiertag = ""
        'Normale Tage
        If nKalender = 0 Then
            sSQL = "SELECT * FROM DAT_Feiertage F WHERE "
        Else
            sSQL = "SELECT * FROM DAT_Feiertage F, DAT_KalenderFeiertage K "
            sSQL &= "WHERE K.FeiertagID = F.FeiertagID "
            sSQL &= "AND K.KalenderID = " & nKalender
            sSQL &= " AND "
        End If
        ' Only day and month are compared, so a fixed holiday repeats every year.
        sSQL &= "F.Tag = " & iTag & " AND Monat = " & iMonat & " "
        sSQL &= "AND Rechenregel = 0"

        tFeiertageTable = goData.oAppData.oGetQueryData(sSQL)

        If Not tFeiertageTable Is Nothing Then
            If tFeiertageTable.Rows.Count > 0 Then
                bFeiertag = True
                sFeiertag = CStr(tFeiertageTable.Rows(0)("Bezeichnung"))
            Else
                ' Example: 01.04.2024 is 1 day after Easter Sunday 31.03.2024 and matches Tag
                ' = 1. For a year outside 1583 to 8202, any date that is not a fixed holiday
                ' raises error 5 here.
                nOsterDifferenz = CInt(DateDiff(DateInterval.Day, gdtGetOstersonntag(iJahr), dtDatum))
                If nKalender = 0 Then
                    sSQL = "SELECT * FROM DAT_Feiertage F WHERE "
                Else
                    sSQL = "SELECT * FROM DAT_Feiertage F, DAT_KalenderFeiertage K "
                    sSQL &= "WHERE K.FeiertagID = F.FeiertagID "
                    sSQL &= "AND K.KalenderID = " & nKalender
                    sSQL &= " AND "
                End If
                sSQL &= "F.Tag = " & nOsterDifferenz & " "
                sSQL &= "AND Rechenregel = 1"

                tFeiertageTable = goData.oAppData.oGetQueryData(sSQL)

                If tFeiertageTable.Rows.Count > 0 Then
                    bFeiertag = True
                    sFeiertag = CStr(tFeiertageTable.Rows(0)("Bezeichnung"))
                Else
                    ' This is the offset from first Advent of the same year, so 20.11.2024
                    ' gives -11.
                    nOsterDifferenz = CInt(DateDiff(DateInterval.Day, gdtGetAdvent(iJahr), dtDatum))
                    If nKalender = 0 Then
                        sSQL = "SELECT * FROM DAT_Feiertage F WHERE "
                    Else
                        sSQL = "SELECT * FROM DAT_Feiertage F, DAT_KalenderFeiertage K "
                        sSQL &= "WHERE K.FeiertagID = F.FeiertagID "
                        sSQL &= "AND K.KalenderID = " & nKalender
                        sSQL &= " AND "
                    End If
                    sSQL &= "F.Tag = " & nOsterDifferenz & " "
                    sSQL &= "AND Rechenregel = 2"

                    tFeiertageTable = goData.oAppData.oGetQueryData(sSQL)

                    If tFeiertageTable.Rows.Count > 0 Then
                        bFeiertag = True
                        sFeiertag = CStr(tFeiertageTable.Rows(0)("Bezeichnung"))
                    End If
                End If
            End If
        End If

        Return bFeiertag
    End Function

    ''' <summary>
    ''' Get the Easter Sunday (OSTERSONNTAG) of the current year: the first Sunday after the
    ''' first full moon after spring begins (March 21st), following the Gregorian calendar.
    ''' </summary>
    ''' <returns>
    ''' Der Ostersonntag des aktuellen Jahres
    ''' </returns>
    ''' <remarks>For a year before 1583 or after 8202 an error 5 is raised.</remarks>
    Public Function gdtGetOstersonntag() As DateTime
        Return gdtGetOstersonntag(DateTime.Today.Year)
    End Function

    ''' <summary>
    ''' Gauss's Easter formula. The result is 22 March plus nE + nC days, which puts it between
    ''' 22 March and 25 April.
    ''' </summary>
    Public Function gdtGetOstersonntag(ByVal nJahr As Integer) As DateTime
        'EASTER SUNDAY for the GREGORIAN CALENDAR
        'Ostersonntag immer am ersten Sonntag nach dem ersten Vollmond nach(!)
        'dem Frühlingsanfang. Frühlingsbeginn ist 21. März.

        If nJahr < 1583 Or nJahr > 8202 Then
            ' Err.Raise(5) reaches the caller as an exception. goFeiertage and mbIstFeiertag
            ' pass their year through unchecked.
            Err.Raise(5)
        End If

        Dim nA As Integer = (8 * (nJahr \ 100) + 13) \ 25 - 2
        Dim nB As Integer = nJahr \ 100 - nJahr \ 400 - 2

        nA = (15 + nB - nA) Mod 30
        Dim nC As Integer = 2 * (nJahr Mod 4) + 4 * (nJahr Mod 7)
        Dim nE As Integer = (nA + 19 * (nJahr Mod 19)) Mod 30

        ' nE = 29 becomes 28, which caps the date at 22 + 28 + 6 = 56 March days, i.e. 25
        ' April. nE = 28 becomes 27 only when nJahr Mod 19 > 10.
        If nE = 29 Then
            nE = 28
        ElseIf nE = 28 Then
            If nJahr Mod 19 > 10 Then
                nE = 27
            End If
        End If

        nC = (6 + nB + nC + 6 * nE) Mod 7
        ' DateSerial rolls day numbers past 31 into April, so day 32 is 01.04. Example: 2024
        ' gives nE = 4 and nC = 5, so day 31 is 31.03.2024.
        Return DateSerial(nJahr, 3, 22 + nE + nC)

    End Function

    Public Function gdtGetAdvent() As DateTime
        Return gdtGetAdvent(Date.Today.Year)
    End Function

    ''' <summary>
    ''' Subtracting (20 + weekday) days from 24.12., with Sunday = 1, gives the fourth Sunday
    ''' before Christmas Day. Example: 24.12.2024 is a Tuesday (3), so 24.12. - 23 = 01.12.2024.
    ''' When 24.12. is a Sunday, first Advent is 03.12. CDate parses "24.12.yyyy" with the
    ''' current culture, so that culture must read day.month.year.
    ''' </summary>
    Public Function gdtGetAdvent(ByVal nJahr As Integer) As Date
        Dim lWeekDay As Integer = Weekday(CDate("24.12." & nJahr), FirstDayOfWeek.Sunday)
        Return DateAdd(DateInterval.Day, -(20 + lWeekDay), CDate("24.12." & nJahr))
    End Function

    ''' <summary>
    ''' Zählt die Arbeitstage je Monat des Jahres.
    ''' Wochenenden und Feiertage zählen damit nicht 
    ''' </summary>
    ''' <returns>Anzahl der Arbeitstage</returns>
    ''' <remarks></remarks>
    Public Function gnArbeitstage() As Integer()
        Return gnArbeitstage(Date.Today.Year, 0, Nothing)
    End Function

    Public Function gnArbeitstage(ByVal nJahr As Integer) As Integer()
        Return gnArbeitstage(nJahr, 0, Nothing)
    End Function

    ''' <summary>
    ''' The array has indexes 0 to 12. Index 0 stays 0, and months use 1 to 12. Saturdays and
    ''' Sundays are never counted.
    ''' </summary>
    Public Function gnArbeitstage(ByVal nJahr As Integer, ByVal nKalender As Integer, Optional ByVal oProgress As UltraProgressBar = Nothing) As Integer()
        Dim nMonatsZaehler As Integer
        Dim nTageZaehler As Integer
        Dim nArbeitstage As Integer
        Dim nArray(12) As Integer
        Dim dtDate As Date

        If Not oProgress Is Nothing Then
            ' There is one PerformStep per day of the year, hence a maximum of 365 or 366.
            oProgress.Maximum = 365
            If Date.IsLeapYear(nJahr) Then
                oProgress.Maximum = 366
            End If

            oProgress.Value = 0
            oProgress.Visible = True
        End If

        For nMonatsZaehler = 1 To 12
            nArbeitstage = 0

            For nTageZaehler = 1 To Date.DaysInMonth(nJahr, nMonatsZaehler)
                ' As in gdtGetAdvent, this string needs a culture that reads day.month.year.
                dtDate = CDate(nTageZaehler & "." & nMonatsZaehler & "." & nJahr)
                ' VB And does not short-circuit, so gbIstFeiertag runs for weekend days too,
                ' with up to three queries per day.
                If Weekday(dtDate, FirstDayOfWeek.Sunday) <> vbSunday And Weekday(dtDate, FirstDayOfWeek.Sunday) <> vbSaturday And Not gbIstFeiertag(dtDate, nKalender) Then
                    nArbeitstage = nArbeitstage + 1
                End If

                If Not oProgress Is Nothing Then
                    oProgress.PerformStep()
                End If
            Next

            nArray(nMonatsZaehler) = nArbeitstage
        Next

        If Not oProgress Is Nothing Then
            oProgress.Hide()
        End If

        Return nArray
    End Function

    ''' <summary>
    ''' Both ends count, and dtBis before dtVon gives 0. Times are compared as well: with dtVon
    ''' 01.03. 12:00 and dtBis 05.03. 00:00, the 05.03. is left out.
    ''' </summary>
    Public Function gnArbeitstage(ByVal dtVon As DateTime, ByVal dtBis As DateTime, Optional ByVal nKalender As Integer = 0) As Integer
        Dim nTageZaehler As Integer
        Dim nArbeitstage As Integer

        While dtVon.AddDays(nTageZaehler) <= dtBis
            If Weekday(dtVon.AddDays(nTageZaehler), FirstDayOfWeek.Sunday) <> vbSunday And Weekday(dtVon.AddDays(nTageZaehler), FirstDayOfWeek.Sunday) <> vbSaturday _
               And Not gbIstFeiertag(dtVon.AddDays(nTageZaehler), nKalender) Then
                nArbeitstage = nArbeitstage + 1
            End If

            nTageZaehler = nTageZaehler + 1
        End While

        Return nArbeitstage
    End Function

    ''' <summary>
    ''' Ermittelt die Kalenderwoche nach den Regeln der aktuellen Kultur (in Deutschland ISO 8601).
    ''' Unterschiede gibt es am Jahresende.
    ''' Gemäß ISO 8601 liegen Tage der letzten Kalenderwoche eines Jahres (KW 52
    ''' oder KW 53) in das folgende Jahr, wenn die Mehrheit ihrer Tage (4 oder mehr) dort
    ''' liegen. Andernfalls gehören sie noch zum aktuellen Jahr. Zur Entscheidung ist es daher
    ''' notwendig, das Jahr des Donnerstags (der im Folgejahr liegt). Es ist also der 4.1
    ''' (1.1. plus 3 Tage) dann im Folgejahr, wenn der Donnerstag ein Tag des Folgejahres ist.
    ''' Andernfalls liegen die letzten Tage der letzten Kalenderwoche noch im aktuellen Jahr.
    ''' </summary>
    ''' <param name="value">Datum</param>
    ''' <returns>Kalenderwoche als Integerzahl</returns>
    ''' <remarks></remarks>
    Public Function gnGetKW(ByVal Value As DateTime) As Integer
        Dim gCal As New Globalization.GregorianCalendar
        Dim gwGeregelt As Globalization.CalendarWeekRule = System.Threading.Thread.CurrentThread.CurrentCulture.DateTimeFormat.CalendarWeekRule
        Dim gdWeekStart As DayOfWeek = System.Threading.Thread.CurrentThread.CurrentCulture.DateTimeFormat.FirstDayOfWeek

        ' GetWeekOfYear counts late December days in the old year even when their week belongs to
        ' the next; the week's fourth day (Thursday with a Monday start) decides, as above.
        If gwGeregelt = Globalization.CalendarWeekRule.FirstFourDayWeek Then Value = Value.AddDays(3 - (Value.DayOfWeek - gdWeekStart + 7) Mod 7)
        Return gCal.GetWeekOfYear(Value, gwGeregelt, gdWeekStart)
    End Function

    ''' <summary>
    ''' Liefert den ersten Tag (Montag) der angegebenen Kalenderwoche. 
    ''' </summary>
    ''' <param name="lYear">Jahreszahl der Woche, deren erster Tag abzurufen ist</param>
    ''' <param name="lKW">KW, deren erster Tag ausgegeben werden soll  </param>
    ''' <returns>Datumswert des ersten Tages der angeforderten Woche</returns>
    ''' <remarks></remarks>
    Public Function gdtGetFirstDateOfWeek(ByVal lYear As Long, ByVal lKW As Long) As Date
        Dim nFirstKW As Integer = gnGetKW(DateSerial(CInt(lYear), 1, 1))
        Dim lYearBeginingCalendarWeek As Integer
        Dim lWeekday As Integer = CInt(DateSerial(CInt(lYear), 1, 1).DayOfWeek)

        ' Sonntag als 7. Tag der Woche
        If lWeekday = 0 Then lWeekday = 7

        ' Test ob neues Jahr sofort in neuer Woche beginnt 
        If nFirstKW = 1 Then
            lYearBeginingCalendarWeek = 1
        Else
            lYearBeginingCalendarWeek = 8
        End If

        ' Examples: for 2025, 1.1. is a Wednesday in week 1, so week 1 starts 30.12.2024. For
        ' 2021, 1.1. is a Friday in week 53, so week 1 starts 04.01.2021.
        Return DateSerial(CInt(lYear), 1, 1).AddDays(7 * (lKW - 1) + lYearBeginingCalendarWeek - lWeekday)

    End Function

End Module
