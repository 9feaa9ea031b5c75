/*
 * Adapts the console's plugin base class to a smaller set of virtual members. Every host-facing
 * override is sealed and forwards either to a virtual member declared here or to the base
 * implementation. MenuEntries drives three paths: menu text for the host, form lookup by FormKey,
 * and command lookup by CommandKey. Settings keys are intercepted before those lookups. Host
 * messages are wrapped in a MessageParameter so a subclass can claim them; unclaimed ones fall
 * back to the base handler.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using System.Collections.Generic;

using bravovel.globals.shared.Communication;

using renralin.console.shared;
using renralin.console.plugins.@interface;
using renralin.core.Core;
using renralin.console.plugins;
using renralin.core.Contracts;
using renralin.core.Views;

namespace renralin.core.Models
{
    public abstract class PluginAdapter : clsPluginAdapter
    {
        #region Default-Values
        // Sollte im Falle von virtuellen Eigenschaften mit Schlüsselwert, wie zum Beispiel
        // gsGetMenuItems überschrieben werden, wurden die abx-Schlüsselwörter aus der mdlPluginAdapter übernommen!
        public override sealed string[] goGetMenuItems()
        {
            // No entries yield null. Entries that all fail the checks below yield an empty array.
            if (MenuEntries == null || MenuEntries.Count == 0)
                return null;

            var result = new List<string>();
            foreach (var m in MenuEntries)
            {
                // An entry needs a Section, a Name, and a form or command key. Name is required
                // here but is not written into the output.
                if (!string.IsNullOrWhiteSpace(m.Section) &&
                    !string.IsNullOrWhiteSpace(m.Name) &&
                    (!string.IsNullOrWhiteSpace(m.FormKey) || !string.IsNullOrWhiteSpace(m.CommandKey)))
                {
                    var te = new List<string>();
                    te.Add("Section:=" + m.Section);
                    te.Add("Path:=" + m.Path);
                    // Form takes precedence over Command. For example, Section "Tools", Path
                    // "Export", FormKey "exp" and no Image give
                    // "Section:=Tools;Path:=Export;Form:=exp". Path is written even when empty.
                    if (!string.IsNullOrWhiteSpace(m.FormKey))
                        te.Add("Form:=" + m.FormKey);
                    else if (!string.IsNullOrWhiteSpace(m.CommandKey))
                        te.Add("Command:=" + m.CommandKey);
                    if (!string.IsNullOrWhiteSpace(m.Image))
                        te.Add("Image:=" + m.Image);
                    result.Add(string.Join(";", te));
                }
            }

            return result.ToArray();
        }

        public override sealed Form goGetForm(string Key)
        {
            if (string.IsNullOrWhiteSpace(Key))
                return null;

            // The settings keys are only intercepted here when they are shown as tabs. Otherwise
            // they go through the normal form lookup below.
            if (TransferSettingsToTab && Key.ToLower() == "settings")
                return GetSettingsForm();
            else if (TransferSettingsToTab && Key.ToLower() == "usersettings")
                return GetUserSettingsForm();

            // Matching ignores case. An entry with a FormKey but no CreateForm factory falls
            // through to GetForm, just like an unknown key.
            var menu = MenuEntries.FirstOrDefault(f => !string.IsNullOrWhiteSpace(f.FormKey) && f.FormKey?.ToLower() == Key?.ToLower());
            if (menu != null && menu.CreateForm != null)
                return menu.CreateForm();

            return GetForm(Key);
        }

        public override sealed void gEntry(string Key)
        {
            if (string.IsNullOrWhiteSpace(Key))
                return;

            // With tab transfer on, both settings keys go to the console command dispatcher. With
            // it off, they open modal dialogs.
            if (TransferSettingsToTab && ((Key.ToLower() == "settings" || Key.ToLower() == "usersettings")))
                ShowFormAsTab(Key.ToLower());
            else if (Key.ToLower() == "settings")
                ShowSettings();
            else if (Key.ToLower() == "usersettings")
                ShowUserSettings();

            // This lookup runs after the settings branches too, so a settings key that no command
            // entry matches also reaches ShowForm(Key).
            var menu = MenuEntries.FirstOrDefault(f => !string.IsNullOrWhiteSpace(f.CommandKey) && f.CommandKey?.ToLower() == Key?.ToLower() && f.ShowForm != null);
            if (menu != null)
                menu.ShowForm();
            else
                ShowForm(Key);
        }

        public override sealed object goMessage(string sender, string message, object param, ref bool handled)
        {
            var p = new MessageParameter(sender, message, param);
            var result = Message(p);
            // The host flag is only written when the subclass claimed the message. On the fallback
            // path it is left for the base implementation to set.
            if (p.Handled)
            {
                handled = p.Handled;
                return result;
            }

            // Rufe nur von hier aus die Standard-Implementation auf, um Infinite-Loops vorzubeugen
            return base.goMessage(sender, message, param, ref handled);
        }

        /// <summary>
        /// Subclasses customise behaviour through the virtual members further down. The defaults of
        /// those members call the base class, so an adapter that overrides nothing behaves like the
        /// plain base adapter.
        /// </summary>
        public override sealed bool gbLicenseRequired => LicenseRequired;
        public override sealed string gsDisplayText() => DisplayText;
        public override sealed bool gbHasSettingsDialog() => HasSettings;
        public override sealed bool gbHasUserSettingsDialog() => HasUserSettings;

        public override sealed long glInitialize() => Initialize();
        public override sealed bool gbCheckDatabase() => CheckDatabase();

        public override sealed bool gbOpenFormMultiple(string Key) => OpenFormMultiple(Key);

        // Für alles anderen gilt die Standardimplementation!
        public override sealed void gEntry(string Key, string Extensions) => base.gEntry(Key, Extensions);
        public override sealed int giLicenceVersionLength() => base.giLicenceVersionLength();
        public override sealed string[] goGetExtensions() => base.goGetExtensions();
        public override sealed string[] goGetGadgets() => base.goGetGadgets();
        public override sealed object goGetProperty(string Key) => base.goGetProperty(Key);
        public override sealed object goTCPMessage(clsTCPDataPackage oDataPackage, ref bool bHandled) => base.goTCPMessage(oDataPackage, ref bHandled);
        public override sealed string gsVersionText => base.gsVersionText;

        #region Helpers
        /// <summary>
        /// Passes the lowercased key to the console command dispatcher, together with the entry
        /// clsPluginServices returns for this adapter.
        /// </summary>
        protected void ShowFormAsTab(string key) => mdlGlobalConsole.gDoCommand(clsPluginServices.GetInstance()[this], string.Empty, key.ToLower(), string.Empty);
        protected void ShowFormDialog(Form form)
        {
            if (form == null)
                return;

            try
            {
                // A form shown modally is not disposed when it closes. The finally block releases
                // it even if ShowDialog throws.
                form.ShowDialog();
            }
            finally
            {
                form.Dispose();
            }
        }

        #region Template-Views
        protected Form CreateDefaultListView(abxControlWrapper control) => new abxListElement(control);
        protected Form CreateDefaultListEditView(abxControlWrapper master, abxControlWrapper slave) => new abxListEditElement(master, slave);
        #endregion
        #endregion
        #endregion

        #region Auto-Properties
        public virtual bool HasUserSettings => false;
        public virtual bool HasSettings => false;
        public virtual bool TransferSettingsToTab => false;
        #endregion

        #region Virtual-Default-Values
        /// <summary>
        /// These defaults read the base members directly, not the sealed overrides above. The
        /// overrides call back into these members, so going through them would recurse.
        /// </summary>
        public virtual string DisplayText => base.gsDisplayText();
        public virtual bool LicenseRequired => base.gbLicenseRequired;
        public virtual bool OpenFormMultiple(string key) => base.gbOpenFormMultiple(key);
        public virtual long Initialize() => base.glInitialize();
        public virtual bool CheckDatabase() => base.gbCheckDatabase();
        #endregion

        #region Virtual-Special-Forms
        /// <summary>
        /// With the default null settings forms, these calls do nothing, because ShowFormDialog
        /// returns on null.
        /// </summary>
        public virtual void ShowSettings() => ShowFormDialog(GetSettingsForm());
        public virtual void ShowUserSettings() => ShowFormDialog(GetUserSettingsForm());
        public virtual void ShowForm(string key) => string.Concat("ShowForm.", key);
        public virtual Form GetForm(string key) => null;
        public virtual Form GetSettingsForm() => null;
        public virtual Form GetUserSettingsForm() => null;
        #endregion

        #region Virtual-Message
        public virtual object Message(MessageParameter parameter) => null;
        #endregion

        #region Auto-Collections
        /// <summary>
        /// The setter is private, so subclasses fill this list through its own methods rather than
        /// replacing it. It starts empty, which makes goGetMenuItems return null.
        /// </summary>
        public virtual List<IMenuEntry> MenuEntries { get; private set; } = new List<IMenuEntry>();
        #endregion
    }
}
