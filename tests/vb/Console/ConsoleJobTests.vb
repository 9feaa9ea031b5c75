Imports System.IO
Imports bravovel.globals.shared.Database
Imports renralin.console.shared
Imports renralin.framework
Imports Xunit

Namespace ConsoleShared

    ''' <summary>Jobs of part 001 on its database, through the SQL Server stand-in.</summary>
    Public Class ConsoleJobTests

        ''' <summary>
        ''' Each test starts from the emptied main database with user 1 signed in.
        ''' </summary>
        Public Sub New()
            Prepare()
        End Sub

        <Fact>
        Public Sub BasicSchema_CreatedOnceAndThenRecognised()
            ' A separate database whose name ends in "_s" starts without any tables. Prepare in
            ' the next test connects back to the main database.
            ConnectNew(msDatabase & "_s")
            Assert.False(goData.oAppData.bExistsTable("SYS_Logins"))

            ' On the empty database the call builds the schema. The second call below must also
            ' succeed on the existing schema.
            Assert.True(gbCheckBasicDatabase(True))

            For Each sTable In {"APP_Plugins", "APP_Licenses", "SYS_Files", "SYS_Rights", "DAT_Dokumente", "DAT_Zeiterfassung", "DAT_Feiertage"}
                Assert.True(goData.oAppData.bExistsTable(sTable), sTable)
            Next
            Assert.True(goData.oAppData.bExistsField("SYS_Users", "Kuerzel"))
            Assert.True(gbCheckBasicDatabase(True))
        End Sub

        <Fact>
        Public Sub ConfigFile_WrittenListedReadAndChecked()
            ' A unique file in cfg beside the test binaries. The Finally block deletes it even
            ' when an assertion fails.
            Dim sFile As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "cfg", "Test_" & Guid.NewGuid.ToString("N") & ".cfg")
            Directory.CreateDirectory(Path.GetDirectoryName(sFile))
            Try
                Dim oWrite As New clsSettings With {.oDatabaseSettings = oSettings(msDatabase), .gsConfigName = "Testmandant"}
                Assert.True(oWrite.SaveFile(sFile))
                ' oSettings only supplies the server's password here; the database name does not
                ' matter. The password must not appear as plain text in the file.
                Assert.DoesNotContain(oSettings("x").sPassword, File.ReadAllText(sFile))

                ' GetConfigFiles maps each config name to its file. goGetConfigFiles lists the
                ' same names as list items.
                Assert.Equal(sFile, RenraLinGlobals.GetConfigFiles()("Testmandant"))
                Assert.Contains(goGetConfigFiles().Cast(Of bravovel.globals.shared.Misc.clsListItem), Function(i) i.ToString = "Testmandant")
                ' Setting the file name reads the settings from it.
                Dim oRead As New clsSettings With {.gsConfigFile = sFile}
                Assert.True(oRead.gbValid)
                ' Database, server system and user all survive the round trip through the file.
                Assert.Equal({msDatabase, "MSSQL", oSettings("x").sUser}, {oRead.oDatabaseSettings.sDatabase, oRead.oDatabaseSettings.sServerSystem, oRead.oDatabaseSettings.sUser})
                Assert.True(oRead.gbCheckDatabase())
            Finally
                File.Delete(sFile)
            End Try
        End Sub

        <Fact>
        Public Sub Login_RecordsOneSessionAndCountsSeats()
            Dim oLogin As New LoginHandler

            ' The console logs in twice and a plugin once. The count below shows that repeated
            ' console logins keep a single session.
            Assert.True(oLogin.Login())
            Assert.True(oLogin.Login())
            Assert.True(oLogin.Login("renralin.plugins.console.demo"))

            Assert.Equal(1, oLogin.GetNumberOfLogins("renralin.console"))
            ' Logging the plugin out leaves the console's session in place until the second
            ' logout.
            Assert.True(oLogin.Logout("renralin.plugins.console.demo"))
            Assert.Equal(0, oLogin.GetNumberOfLogins("renralin.plugins.console.demo"))
            Assert.True(oLogin.Logout())
            Assert.Equal(0, oLogin.GetNumberOfLogins("renralin.console"))
            ' Logging in recorded a LastLogin value for user 1.
            Assert.NotNull(goData.oAppData.oLookup("LastLogin", "SYS_Users", "UserID = 1"))
        End Sub

        <Fact>
        Public Sub Rights_OfUsersGroupsAndMenus()
            ' The shared column list for the rows below. ObjectType and AuthType are 0 for user 1
            ' and 1 for group 10.
            Dim sInsert As String = "INSERT INTO SYS_Rights (Plugin, IndexID, ObjectID, ObjectType, AuthID, AuthType, Class, Object, ObjectTag, Flags) VALUES "
            ' Detail rows for plugin "demo", index 4: user 1 gets flags 2 and group 10 gets flags
            ' 1.
            goData.oAppData.bExecSQL(sInsert & "('demo', 4, 1, 0, NULL, NULL, NULL, NULL, NULL, 2), ('demo', 4, 10, 1, NULL, NULL, NULL, NULL, NULL, 1)")
            ' Menu item 7: user 1 has 0 and group 10 has 1.
            goData.oAppData.bExecSQL(sInsert & "(NULL, NULL, NULL, NULL, 1, 0, 'clsMenuItem', '7', 'demo', 0), (NULL, NULL, NULL, NULL, 10, 1, 'clsMenuItem', '7', 'demo', 1)")
            ' Menu item 8 has only the user's row, with 0.
            goData.oAppData.bExecSQL(sInsert & "(NULL, NULL, NULL, NULL, 1, 0, 'clsMenuItem', '8', 'demo', 0)")
            ' Without a detail row, the group's GlobalAccess 1 gives it no rights (0) rather than -1.
            goData.oAppData.bExecSQL("UPDATE SYS_UserGroups SET GlobalAccess = 1")

            Assert.Equal(3, gnGetRights("demo", 4, 1))
            ' Index 5 has no row at all, so the result is -1.
            Assert.Equal(-1, gnGetRights("demo", 5, 1))
            ' The user's own row alone gives 0. Passing True as the last argument takes the
            ' group's 1 into account.
            Assert.Equal(0L, glGetUserRights(1, "clsMenuItem", "7", "demo"))
            Assert.Equal(1L, glGetGroupRights(10, "clsMenuItem", "7", "demo"))
            Assert.Equal(1L, glGetUserRights(1, "clsMenuItem", "7", "demo", True))
            ' Item 7 is allowed through the group. Item 8 has no group row and is refused.
            Assert.True(gbCheckMenuRights(7, "demo"))
            Assert.False(gbCheckMenuRights(8, "demo"))
            ' A user whose global rights forbid everything (-1) is refused every menu item.
            goData.oAppData.bExecSQL("UPDATE SYS_Users SET GlobalRights = 0 WHERE UserID = 1")
            Assert.False(gbCheckMenuRights(7, "demo"))
        End Sub

        <Fact>
        Public Sub Calendar_HolidaysWorkingDaysAndWeeks()
            Assert.Equal(#3/31/2024#, gdtGetOstersonntag(2024))
            Assert.Equal(#12/1/2024#, gdtGetAdvent(2024))
            ' Called twice. The count below shows that the holidays are stored only once.
            EnsureFeiertageCreated()
            EnsureFeiertageCreated()
            Assert.Equal(1, goData.oAppData.oExecScalar("SELECT COUNT(*) FROM DAT_Feiertage WHERE Bezeichnung = 'Neujahr'", 0))

            ' Each holiday list item carries the name as its text and the date as ItemData.
            Assert.Contains(goFeiertage(2024), Function(i) i.ToString = "Buß- und Bettag" AndAlso CDate(i.ItemData) = #11/20/2024#)
            Assert.True(gbIstFeiertag(#5/9/2024#))
            Assert.Equal("Tag der deutschen Einheit", gsGetFeiertag(#10/3/2024#))
            Assert.False(gbIstFeiertag(#5/10/2024#))
            ' Mo 30.9. to Su 6.10.2024: the 3rd of October and the weekend are no working days.
            Assert.Equal(4, gnArbeitstage(#9/30/2024#, #10/6/2024#))
            Assert.Equal(10, gnGetKW(#3/4/2024#))
            ' Under the ISO 8601 rule a week belongs to the year that holds its Thursday, so late
            ' December days can fall in week 1.
            Assert.Equal(1, gnGetKW(#12/30/2025#))
            ' The inverse of the week number above: week 10 starts on a Monday.
            Assert.Equal(#3/4/2024#, gdtGetFirstDateOfWeek(2024, 10))
        End Sub

        <Fact>
        Public Sub TimeEntry_SavedOpenAndReloaded()
            ' A new entry for object 42 and user 1, with a start time only.
            Dim oEntry As New clsZeiteintrag("clsKontakteintrag", 42, 1, #3/4/2024 9:00:00 AM#)
            oEntry.sMemo = "Telefonat"
            oEntry.OrderID = 7
            Assert.True(oEntry.bSave())
            Assert.True(oEntry.lTimeID > 0)

            Dim oOpen As New clsZeiteintrag(oEntry.lTimeID)
            Assert.True(oOpen.bValid)
            ' Without an end time the reloaded entry counts as open.
            Assert.True(oOpen.bIsOpen)
            Assert.Null(oOpen.dtEnde)
            Assert.Equal({"Telefonat", "7"}, {oOpen.sMemo, CStr(oOpen.OrderID)})

            oOpen.gStop(#3/4/2024 10:30:00 AM#)
            ' The duration is set apart from the 1.5 hours between start and stop. The reload
            ' keeps the given 2.25.
            oOpen.nDauer = 2.25
            Assert.True(oOpen.bSave())
            Dim oDone As New clsZeiteintrag(oEntry.lTimeID)
            Assert.False(oDone.bIsOpen)
            Assert.Equal(#3/4/2024 10:30:00 AM#, oDone.dtEnde)
            Assert.Equal(2.25, oDone.nDauer)
            Assert.Equal(7, oDone.OrderID)
            ' The next free time of a day is the end of its latest entry.
            Dim oDay As New clsZeiteintrag("clsKontakteintrag", 42, 1, #3/11/2024 8:00:00 AM#)
            oDay.gStop(#3/11/2024 11:15:00 AM#)
            Assert.True(oDay.bSave())
            Assert.Equal(#3/11/2024 11:15:00 AM#, clsZeiteintrag.dtGetNextFreeTime(#3/11/2024#))

            ' A failed insert (its number already taken) leaves the entry new: saving again inserts
            ' it. An entry stopped by a duration alone is not the last open one.
            Dim lTaken As Long = CLng(goData.oAppData.oExecScalar("SELECT Tan FROM SYS_Tan WHERE Tabelle = 'DAT_Zeiterfassung'", 0)) + 1
            ' Takes the next number that SYS_Tan would hand out, so the first insert below
            ' collides with this row.
            Assert.True(goData.oAppData.bExecSQL("INSERT INTO DAT_Zeiterfassung (TimeID, UserID) VALUES (" & lTaken & ", -1)"))
            Dim oRetry As New clsZeiteintrag("clsKontakteintrag", 42, 1, #1/1/2030 9:00:00 AM#) With {.nDauer = 15}
            Forms.AnswerMessage("OK")
            Assert.False(oRetry.bSave())
            Assert.True(oRetry.bSave())
            ' The entry was stored once, under its new number and with its duration.
            Assert.Equal(1, CInt(goData.oAppData.oLookup("COUNT(*)", "DAT_Zeiterfassung", "TimeID = " & oRetry.lTimeID & " AND Duration = 15")))
            ' The entry has only a duration and no stop time. When no open entry exists at all,
            ' the fallback 0 stands in its place.
            Assert.NotEqual(oRetry.lTimeID, If(clsZeiteintrag.dtGetLastOpen()?.lTimeID, 0))
        End Sub

    End Class

End Namespace
