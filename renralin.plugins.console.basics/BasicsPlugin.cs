using System.Collections;

using renralin.console.shared;
using renralin.core.Models;
using renralin.framework;

namespace renralin.plugins.console.basics
{
    /// <summary>
    /// The console's basic plugin: its menu opens the console's own shared windows (pick lists,
    /// documents, time entries, free fields, item selection, start page). It needs no licence.
    /// </summary>
    public class BasicsPlugin : PluginAdapter
    {
        private const string Section = "Basis";

        public BasicsPlugin()
        {
            MenuEntries.Add(new MenuEntry(Section, "Auswahllisten") { FormKey = "picklist", CreateForm = () => new frmPickList(true) });
            MenuEntries.Add(new MenuEntry(Section, "Dokumente") { FormKey = "dokumente", CreateForm = () => new frmDokumente("Allgemein", 0L) });
            MenuEntries.Add(new MenuEntry(Section, "Zeiten") { FormKey = "zeiten", CreateForm = () => new frmZeiten(mdlGlobalFramework.goUserData.UserID) });
            MenuEntries.Add(new MenuEntry(Section, "Freifelder") { FormKey = "freifelder", CreateForm = () => new frmFreifelder(mdlGlobalFramework.goData.oOLData, new ArrayList { "KHKAdressen" }, "KHKAdressen") });
            MenuEntries.Add(new MenuEntry(Section, "Benutzer auswählen")
            {
                FormKey = "selectitem",
                CreateForm = () => new frmSelectItem { Query = "SELECT UserID, LoginName FROM SYS_Users ORDER BY LoginName", DataField = "UserID", ListField = "LoginName" }
            });
            MenuEntries.Add(new MenuEntry(Section, "Startseite") { FormKey = "startseite", CreateForm = () => new frmBrowser(true, "about:blank") });
        }

        public override bool LicenseRequired => false;
        public override string DisplayText => "Basis";
    }
}
