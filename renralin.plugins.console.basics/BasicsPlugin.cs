using System;
using System.Collections;
using System.Windows.Forms;

using bravovel.globals.shared.Database;
using bravovel.globals.shared.Misc;
using renralin.console.shared;
using renralin.core.Models;
using renralin.framework;

namespace renralin.plugins.console.basics
{
    /// <summary>
    /// The console's basic plugin: its menu opens the console's own shared windows (pick lists,
    /// documents, time entries and free fields of an Office Line record, start page, browser). It
    /// needs no licence.
    /// </summary>
    public class BasicsPlugin : PluginAdapter
    {
        private const string Section = "Basis";

        // Query, DataField, ListField and caption of frmSelectItem for an address and an article.
        private static readonly string[] Address = { "SELECT Adresse, Mandant, Name1 FROM KHKAdressen ORDER BY Name1", "Adresse;Mandant", "Name1", "Adresse auswählen" };
        private static readonly string[] Article = { "SELECT Artikelnummer, Mandant, Bezeichnung1 FROM KHKArtikel ORDER BY Bezeichnung1", "Artikelnummer;Mandant", "Bezeichnung1", "Artikel auswählen" };

        public BasicsPlugin()
        {
            MenuEntries.Add(new MenuEntry(Section, "Auswahllisten") { CommandKey = "picklist", ShowForm = () => ShowFormDialog(new frmPickList(true)) });
            MenuEntries.Add(new MenuEntry(Section, "Dokumente") { FormKey = "dokumente", CreateForm = () => ForRecord(Address, item => new frmDokumente("Adresse", Convert.ToInt64(item.ItemData))) });
            MenuEntries.Add(new MenuEntry(Section, "Zeiten") { FormKey = "zeiten", CreateForm = () => ForRecord(Address, item => new frmZeiten("Adresse", Convert.ToInt64(item.ItemData), mdlGlobalFramework.goUserData.UserID)) });
            MenuEntries.Add(new MenuEntry(Section, "Freifelder Adressen") { FormKey = "freifelder", CreateForm = () => ForRecord(Address, item => FreeFields("KHKAdressen", "Adresse", "Adresse = " + item.ItemData, item)) });
            MenuEntries.Add(new MenuEntry(Section, "Freifelder Artikel") { FormKey = "freifelderartikel", CreateForm = () => ForRecord(Article, item => FreeFields("KHKArtikel", "Artikel", "Artikelnummer = " + mdlGlobalDatabase.gsSQLString(item.ItemData.ToString()), item)) });
            MenuEntries.Add(new MenuEntry(Section, "Startseite") { FormKey = "startseite", CreateForm = () => new frmBrowser(true, StartPage) });
            MenuEntries.Add(new MenuEntry(Section, "Browser") { FormKey = "browser", CreateForm = () => new frmBrowser(false, StartPage) });
        }

        public override bool LicenseRequired => false;
        public override string DisplayText => "Basis";

        /// <summary>The start page's address, the console setting System\Konsole, Startseite\URL.</summary>
        private static string StartPage => mdlGlobalRegistry.gsGetRegistry("System", "Konsole", "Startseite", "URL", "about:blank");

        /// <summary>
        /// The form of the Office Line record that the user picks in frmSelectItem (its key as
        /// ItemData, "Mandant:=n;" as Tag), titled with the record; null when the user cancels.
        /// </summary>
        private static Form ForRecord(string[] pick, Func<clsListItem, Form> create)
        {
            if (mdlGlobalFramework.goData.oOLData == null)
            {
                MessageBox.Show("Es ist keine Office Line-Datenbank eingerichtet.", pick[3], MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return null;
            }
            using (var select = new frmSelectItem { DataObject = mdlGlobalFramework.goData.oOLData, Query = pick[0], DataField = pick[1], ListField = pick[2], Caption = pick[3] })
            {
                if (select.ShowDialog() != DialogResult.OK)
                    return null;
                var form = create(select.Result);
                form.Text += ": " + select.Result.ItemText;
                return form;
            }
        }

        /// <summary>The free fields of one record, read once the form has loaded (gUpdate).</summary>
        private static Form FreeFields(string table, string className, string where, clsListItem item)
        {
            var mandant = GlobalMisc.gsParamStr("Mandant", item.Tag.ToString());
            var form = new frmFreifelder(mdlGlobalFramework.goData.oOLData, new ArrayList { table }, className);
            form.Load += (sender, e) => form.gUpdate(table + ":=Mandant = " + mandant + " AND " + where + ";" + item.Tag);
            return form;
        }
    }
}
