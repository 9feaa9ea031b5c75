Imports System.IO
Imports renralin.console.shared
Imports renralin.console.shared.database
Imports renralin.framework
Imports Xunit

Namespace ConsoleShared

    ''' <summary>Database connectors, translation and favourites of part 001.</summary>
    Public Class ConsoleServiceTests

        ''' <summary>
        ''' Each test gets its own instance, so Prepare runs before every test in this class.
        ''' </summary>
        Public Sub New()
            Prepare()
        End Sub

        <Fact>
        Public Sub Connectors_RegisteredFromTheProgramFolder()
            Dim sBin As String = Path.GetDirectoryName(GetType(ConsoleServiceTests).Assembly.Location)
            Dim oEngine As New Database.clsFrameworkDatabaseEngine

            ' Connectors are discovered in the given folder and registered on the engine passed
            ' in. MSSQL is expected to have both a connector and connector forms, while "Access"
            ' yields no forms.
            clsDatabaseSystems.GetInstance().RegisterDatabaseConnectors(oEngine, sBin)

            Assert.NotNull(oEngine.goGetDatabaseConnector("MSSQL"))
            Assert.NotNull(clsDatabaseSystems.GetInstance().GetConnectorForms("MSSQL"))
            Assert.Null(clsDatabaseSystems.GetInstance().GetConnectorForms("Access"))
        End Sub

        <Fact>
        Public Sub Translation_ReadsActiveTextsAndRecordsMissingOnes()
            goData.oAppData.bExecSQL("INSERT INTO SYS_Sprachen (CultureKey, Culture) VALUES ('EN', 'en-US')")
            ' Two texts for frmTest in EN: btnOK is active (Aktiv -1) and lblName is inactive (0).
            goData.oAppData.bExecSQL("INSERT INTO SYS_SprachenControls (Form, Property, CultureKey, Value, Aktiv) VALUES ('frmTest', 'btnOK.Text', 'EN', 'Save', -1), ('frmTest', 'lblName.Text', 'EN', 'Name', 0)")
            Dim oReader As clsResourceReader = clsResourceReader.GetInstance()
            ' Choosing the key EN switches the thread's UI culture to that row's Culture column,
            ' en-US.
            oReader.gSetCultureByKey("EN")
            Assert.Equal("en-US", Threading.Thread.CurrentThread.CurrentUICulture.Name)

            Assert.Equal("Save", oReader.gsGetResourceString("frmTest", "btnOK.Text", oReader.sCultureKey, "Speichern"))
            ' The inactive row is ignored, so the caller's default "Name:" comes back instead of
            ' the stored "Name".
            Assert.Equal("Name:", oReader.gsGetResourceString("frmTest", "lblName.Text", "EN", "Name:"))
            ' A text with no row at all returns the default, and the next lookup shows it is also
            ' written to SYS_SprachenControls with the default as its value.
            Assert.Equal("Abbrechen", oReader.gsGetResourceString("frmTest", "btnCancel.Text", "EN", "Abbrechen"))
            Assert.Equal("Abbrechen", goData.oAppData.oLookup("Value", "SYS_SprachenControls", "Form = 'frmTest' AND Property = 'btnCancel.Text' AND CultureKey = 'EN'"))
            ' Three rows now exist for frmTest in EN: the two inserted ones and the recorded
            ' btnCancel.
            Assert.Equal(3, oReader.gsGetAllResourceStrings("frmTest", "EN").Count())
            oReader.gSetCulture("de-DE")
            ' de-DE has no SYS_Sprachen row, and the key then reads "(none)".
            Assert.Equal("(none)", oReader.sCultureKey)
        End Sub

        <Fact>
        Public Sub Favourites_KeepTheNineNewestOfAMenu()
            ' Ten entries go to the menu Kunden, then one goes to Artikel to show that the menus
            ' are counted separately.
            For i = 1 To 10
                PluginFavoritsProvider.AddFavoritEntry("renralin.plugins.console.demo", "Kunden", "frmKunde", "Kunde " & i, Nothing)
            Next
            PluginFavoritsProvider.AddFavoritEntry("renralin.plugins.console.demo", "Artikel", "frmArtikel", "Artikel", Nothing)

            Dim oRows = goData.oAppData.oGetQueryData("SELECT MenuCaption FROM SYS_FavoritesPlugins WHERE MenuKey = 'Kunden' AND UserID = 1 ORDER BY MenuIndex").Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))).ToList()
            ' Only nine entries per menu are kept: Kunde 1, the oldest, is gone, so in MenuIndex
            ' order the list runs from Kunde 2 to Kunde 10.
            Assert.Equal(9, oRows.Count)
            Assert.Equal({"Kunde 2", "Kunde 10"}, {oRows.First, oRows.Last})
            ' The first entry of another menu gets MenuIndex 0; the -1 default would mean that no
            ' row exists.
            Assert.Equal(0, goData.oAppData.oExecScalar("SELECT MenuIndex FROM SYS_FavoritesPlugins WHERE MenuKey = 'Artikel'", -1))
        End Sub

    End Class

End Namespace
