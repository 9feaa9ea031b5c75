Imports System.IO
Imports System.Windows.Forms
Imports DevExpress.XtraEditors
Imports Infragistics.Win.UltraWinEditors
Imports Infragistics.Win.UltraWinGrid
Imports renralin.console.plugins.interface
Imports renralin.console.shared
Imports renralin.console.views
Imports renralin.framework
Imports Xunit

Namespace Forms

    ''' <summary>
    ''' The console's Basis menu (renralin.plugins.console.basics) run from the main window as a
    ''' double click runs it, on the forms' databases with their Office Line database.
    ''' </summary>
    Public Class BasisMenuTests
        Inherits FormsTest

        Private ReadOnly moMain As New MainView

        Public Sub New()
            Connect()
            clsPluginServices.GetInstance().Clear()
            clsPluginServices.GetInstance().LoadPlugin(Path.Combine(sRoot, "bin", "renralin.plugins.console.basics.dll"), "", Nothing)
            goApplicationMainForm = moMain
            moMain.LoadMenu()
            Show(moMain)
        End Sub

        ''' <summary>Runs the entry; with sPick, picks that record in the selection dialog it opens.</summary>
        Private Function oRun(sEntry As String, Optional sPick As String = Nothing) As Form
            If sPick IsNot Nothing Then
                OnDialog("frmSelectItem", Function(d)
                                              Dim oList = oFind(Of ListBox)(d, "lbData")
                                              oList.SelectedItem = oList.Items.Cast(Of Object).Single(Function(i) i.ToString() = sPick)
                                              oFind(Of Button)(d, "btnOk").PerformClick()
                                              Return True
                                          End Function)
            End If
            moMain.RunMenuItem(goMenu.Sections.Single(Function(s) s.Key = "Basis").MenuItems.Single(Function(i) i.Text = sEntry))
            Pump()
            Return moMain.Forms.FirstOrDefault()
        End Function

        ''' <summary>The documents of a picked address, in a tab: a new file is added and linked to it.</summary>
        <Fact>
        Public Sub Dokumente_OfAPickedAddress_AddsADocument()
            Assert.True(goData.oAppData.bExecSQL("DELETE FROM DAT_DokumenteLinks WHERE ObjektKlasse = 'Adresse'"))
            Dim sFile As String = Path.Combine(Path.GetTempPath(), "basis-" & Guid.NewGuid.ToString("N") & ".txt")
            File.WriteAllText(sFile, "Angebot")
            Try
                Dim oForm = Assert.IsType(Of frmDokumente)(oRun("Dokumente", "Schmidt Bau GmbH"))
                Assert.Equal("Dokumente: Schmidt Bau GmbH", oForm.Text)
                AddDocument(oForm, "Angebot Schmidt", sFile)
                Assert.Equal("Angebot Schmidt", oFind(Of DataGridView)(oForm, "ugDokumente").Rows(0).Cells("Titel").Value)
                Assert.Equal("10002", goData.oAppData.oLookup("ObjektID", "DAT_DokumenteLinks", "ObjektKlasse = 'Adresse'"))
            Finally
                File.Delete(sFile)
            End Try
        End Sub

        ''' <summary>The times of a picked address, in a tab: an entry with a typed duration is listed and saved for it.</summary>
        <Fact>
        Public Sub Zeiten_OfAPickedAddress_RecordsAnEntry()
            Assert.True(goData.oAppData.bExecSQL("DELETE FROM DAT_Zeiterfassung WHERE ClassID = 'Adresse'"))
            Dim oForm = Assert.IsType(Of frmZeiten)(oRun("Zeiten", "Müller & Söhne KG"))
            OnDialog("frmZeitenEintragen", Function(d)
                                               oFind(Of DateEdit)(d, "uccDatum").EditValue = #2024-03-04#
                                               oFind(Of TimeSpanEdit)(d, "dteBeginn").EditValue = New TimeSpan(9, 0, 0)
                                               oFind(Of SpinEdit)(d, "txtDauer").EditValue = 30D
                                               oFind(Of Button)(d, "SimpleButton1").PerformClick()
                                               Return True
                                           End Function)
            oFind(Of Button)(oForm, "cmdAddTime").PerformClick()
            Assert.Equal("04.03.2024 09:00|30", String.Join("|", {"StartTime", "Duration"}.Select(Function(c) oFind(Of DataGridView)(oForm, "ugZeiten").Rows(0).Cells(c).Value)))
            Assert.Equal(30.0, CDbl(goData.oAppData.oLookup("Duration", "DAT_Zeiterfassung", "ClassID = 'Adresse' AND ObjectID = 10001 AND UserID = 1")))
        End Sub

        ''' <summary>The free fields of a picked address and of a picked article show their values and save edits.</summary>
        <Fact>
        Public Sub Freifelder_OfAPickedAddressAndArticle_ShowAndSave()
            Assert.True(goData.oOLData.bExecSQL("UPDATE KHKArtikel SET USER_Gewicht = 0.0125 WHERE Artikelnummer = 'A-100'"))
            Assert.True(goData.oOLData.bExecSQL("UPDATE KHKAdressen SET USER_Branche = 'HAN' WHERE Adresse = 10001"))
            Assert.True(goData.oAppData.bExecSQL("DELETE FROM APP_Registry WHERE Section LIKE 'Freifeldanzeige\%'"))
            ' Address fields show once the administration lets them (OLViewer\BDF).
            Assert.True(gbWriteRegistry("System", "OLViewer\BDF\USER_Branche", "Freifeld", "Anzeigen", "-1"))
            For Each sField In {"KHKAdressen\USER_Branche", "KHKArtikel\USER_Gewicht"}
                Dim asField = sField.Split("\"c)
                Assert.True(gbWriteRegistry(1, "*", "User", "Freifeldanzeige\" & sField, If(asField(0) = "KHKArtikel", "Artikel", "Adresse"), "Bezeichnung", asField(1), "Tabelle:=" & asField(0) & ";Feldname:=" & asField(1)))
            Next

            For Each oCase In {({"Freifelder Adressen", "Müller & Söhne KG", "HAN"}), ({"Freifelder Artikel", "Schraube M6", "0,0125"})}
                Dim oForm = Assert.IsType(Of frmFreifelder)(oRun(oCase(0), oCase(1)))
                Dim oGrid = oFind(Of UltraGrid)(oForm, "ugFreifelder")
                Assert.Equal(1, oGrid.Rows.Count)
                Assert.Equal(oCase(2), CStr(oGrid.Rows(0).Cells("Wert").Value))
                oGrid.Rows(0).Cells("Wert").Value = If(oCase(2) = "HAN", CObj("BAU"), 0.5D)
                oFind(Of Button)(oForm, "cmdSave").PerformClick()
            Next
            Assert.Equal("BAU", goData.oOLData.oLookup("USER_Branche", "KHKAdressen", "Adresse = 10001"))
            Assert.Equal(0.5D, CDec(goData.oOLData.oLookup("USER_Gewicht", "KHKArtikel", "Artikelnummer = 'A-100'")))
        End Sub

        ''' <summary>The start page and the browser load the address of the console setting.</summary>
        <Fact>
        Public Sub Startseite_AndBrowser_LoadTheConfiguredPage()
            Using oPages As New TestPages(18732)
                Assert.True(gbWriteRegistry("System", "Konsole", "Startseite", "URL", "http://127.0.0.1:18732/start"))
                Dim oStart = Assert.IsType(Of frmBrowser)(oRun("Startseite"))
                Assert.True(bWaitFor(Function() oPages.Requests.Contains("/start")))
                Assert.False(oStart.UrlVisible)
                Assert.Equal(1, Application.OpenForms.OfType(Of frmBrowser).Count)

                ' The browser, with its address bar for typed addresses, begins at the start page.
                Assert.True(Assert.IsType(Of frmBrowser)(oRun("Browser")).UrlVisible)
                Assert.True(bWaitFor(Function() oPages.Requests.Count = 2))
                ' A dialog disables the window below it, and Mono's control reloads the start page then;
                ' that is no link followed, so no browser window opens.
                OnDialog("frmPickList", Function(d)
                                            d.Close()
                                            Return True
                                        End Function)
                oRun("Auswahllisten")
                Assert.Equal(2, Application.OpenForms.OfType(Of frmBrowser).Count)
            End Using
        End Sub

        ''' <summary>Auswahllisten opens as a dialog, where an item is picked and OK ends it; no tab stays.</summary>
        <Fact>
        Public Sub Auswahllisten_IsADialogThatEndsWithOK()
            Assert.True(goData.oAppData.bExecSQL("DELETE FROM APP_Gruppen WHERE GroupName = 'Basis'"))
            Assert.True(goData.oAppData.bExecSQL("INSERT INTO APP_Gruppen (GroupName, Item, Value) VALUES ('Basis', '1', 'Eins'), ('Basis', '2', 'Zwei')"))
            Dim oPickList As Form = Nothing
            Dim bModal As Boolean
            OnDialog("frmPickList", Function(d)
                                        oPickList = d
                                        bModal = d.Modal
                                        Dim oGroups = oFind(Of UltraComboEditor)(d, "uceGruppen")
                                        oGroups.SelectedItem = oGroups.Items.Cast(Of Infragistics.Win.ValueListItem).Single(Function(i) CStr(i.DataValue) = "Basis")
                                        oFind(Of DataGridView)(d, "ugList").Rows(1).Selected = True
                                        oFind(Of Button)(d, "cmdOK").PerformClick()
                                        Return True
                                    End Function)
            Assert.Null(oRun("Auswahllisten"))
            Assert.True(bModal)
            Assert.Equal(DialogResult.OK, oPickList.DialogResult)
            Assert.False(oPickList.Visible)
        End Sub

    End Class

End Namespace
