using System.Linq;
using System.Windows.Forms;

using renralin.console.plugins.@interface;
using renralin.console.shared;
using renralin.console.shared.AdminMenu;
using renralin.core.Models;

namespace renralin.plugins.console.administration
{
    /// <summary>
    /// The console's administration plugin: its menu opens the console's own administration
    /// windows. It needs no licence.
    /// </summary>
    public class AdministrationPlugin : PluginAdapter
    {
        private const string Section = "Administration";

        public AdministrationPlugin()
        {
            MenuEntries.Add(new MenuEntry(Section, "Verwaltung") { FormKey = "adminmenu", CreateForm = () => new AdminMenuView() });
            // The two configuration windows finish through their DialogResult: they open as modal dialogs.
            MenuEntries.Add(new MenuEntry(Section, "Konfiguration bearbeiten") { CommandKey = "konfiguration", ShowForm = () => ShowFormDialog(new frmAppKonfiguration(mdlGlobalConsole.goSettings.gsConfigFile)) });
            MenuEntries.Add(new MenuEntry(Section, "Konfigurationsassistent") { CommandKey = "assistent", ShowForm = () => ShowFormDialog(new frmConfigurationAssistant()) });
            MenuEntries.Add(new MenuEntry(Section, "Plugins registrieren") { CommandKey = "registrieren", ShowForm = RegisterPlugins });
        }

        public override bool LicenseRequired => false;
        public override string DisplayText => "Administration";

        /// <summary>
        /// Registers every loaded plugin with its menu in the database and reports the result.
        /// </summary>
        private static void RegisterPlugins()
        {
            var registrator = new PluginRegistrator();
            var errors = clsPluginServices.GetInstance()
                .SelectMany(plugin => registrator.RegisterPlugin(plugin, null).ErrorMessages ?? Enumerable.Empty<string>())
                .ToArray();
            MessageBox.Show(errors.Length == 0 ? "Die geladenen Plugins wurden registriert." : string.Join("\n", errors),
                            "Plugins registrieren", MessageBoxButtons.OK, errors.Length == 0 ? MessageBoxIcon.Information : MessageBoxIcon.Warning);
        }
    }

    /// <summary>
    /// The admin menu: the items of the loaded plugins (AdminMenuCreator), each container followed by
    /// its sub-items; a double click opens one.
    /// </summary>
    public class AdminMenuView : Form
    {
        private readonly ListBox items = new ListBox { Dock = DockStyle.Fill, DisplayMember = "Name" };

        public AdminMenuView()
        {
            Name = "AdminMenuView";
            Text = "Verwaltung";
            items.Items.AddRange(new AdminMenuCreator().Create().SelectMany(item => new[] { item }.Concat(item.SubItems)).Cast<object>().ToArray());
            items.DoubleClick += (sender, e) =>
            {
                if (items.SelectedItem is IAdminExplorerBarItem item)
                    AdminMenuSettings.Handler.ActivateMenu(item.Key);
            };
            Controls.Add(items);
        }
    }
}
