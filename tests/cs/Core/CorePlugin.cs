/*
 * Gives tests a console plugin whose calls and settings are recorded in static members, so a test
 * can see what the host did with it. The constructor registers four menu entries covering these
 * cases: a form key with a form, a command key with an action, an entry with neither, and a
 * default list-edit view. KundenControl counts what its host calls on it. KundenWrapper gives that
 * control one button-bar button and a drop-down with a menu-only child.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using renralin.core.Contracts;
using renralin.core.Models;

// A console plugin written on part 002's PluginAdapter, named like the console's plugins
// (renralin.plugins.console.coretest), with a list view of its own control.
namespace renralin.plugins.console.coretest
{
    public class CorePlugin : PluginAdapter
    {
        /// <summary>
        /// Static, so a test sets it before the host reads TransferSettingsToTab from any instance.
        /// </summary>
        public static bool Tabs;
        /// <summary>
        /// Shared by all instances and never cleared here; it receives "export" from the menu
        /// action and "show &lt;key&gt;" from ShowForm.
        /// </summary>
        public static readonly List<string> Calls = new List<string>();

        public CorePlugin()
        {
            MenuEntries.Add(new MenuEntry("Tools", "Listen", "Kunden") { FormKey = "kunden", Image = "my icon.png", CreateForm = () => new Form { Name = "frmKunden", Controls = { new Label() } } });
            MenuEntries.Add(new MenuEntry("Tools", "Aktionen") { CommandKey = "export", ShowForm = () => Calls.Add("export") });
            MenuEntries.Add(new MenuEntry("Tools", "Ohne Schlüssel"));
            MenuEntries.Add(new MenuEntry("Tools", "Liste") { FormKey = "liste", CreateForm = () => CreateDefaultListEditView(new KundenWrapper(), new KundenWrapper()) });
        }

        public override bool LicenseRequired => false;
        public override bool HasSettings => true;
        public override bool TransferSettingsToTab => Tabs;
        public override Form GetSettingsForm() => new Form { Name = "frmSettings", Controls = { new Label() } };
        /// <summary>
        /// Only the key "extra" yields a form; any other key returns null.
        /// </summary>
        public override Form GetForm(string key) => key == "extra" ? new Form { Name = "frmExtra" } : null;
        public override void ShowForm(string key) => Calls.Add("show " + key);

        public override object Message(MessageParameter parameter)
        {
            // Other messages return null and leave Handled unchanged.
            if (parameter.Message != "core.Echo") return null;
            parameter.Handled = true;
            // The integer parameter comes back incremented, so 41 returns 42.
            return parameter.GetParameter<int>() + 1;
        }
    }

    public class Kunde
    {
        public string Name { get; set; }
        public int Nummer { get; set; }
    }

    /// <summary>A plugin's control that records what its host tells it; it refuses the first close.</summary>
    public class KundenControl : UserControl, IAbxControl
    {
        public IAbxHost Host;
        public IFramework Framework;
        public abxControlWrapper Parent;
        public FormTag Data;
        public int ShownCount, ClosingCount;
        public bool ShownUninitialized;

        public void Initialize(IAbxHost view, IFramework framework, abxControlWrapper parent, FormTag data) =>
            (Host, Framework, Parent, Data) = (view, framework, parent, data);

        public void Shown()
        {
            // Once set, the flag stays set: one Shown call before Initialize marks it for good.
            ShownUninitialized |= Host == null;
            ShownCount++;
        }

        /// <summary>
        /// The first call makes ClosingCount 1 and sets cancel to true; the second makes it 2 and
        /// allows the close.
        /// </summary>
        public void Closing(ref bool cancel) => cancel = ++ClosingCount == 1;
    }

    public class KundenWrapper : abxControlWrapper<KundenControl>
    {
        /// <summary>
        /// Static and shared by every wrapper, unlike Id, so a test can find the "Neu" button from
        /// any instance.
        /// </summary>
        public static readonly Guid NewId = Guid.NewGuid();
        public override Guid Id { get; } = Guid.NewGuid();
        public override string Title => "Kunden";
        public override bool HideTitle => false;

        public KundenWrapper()
        {
            Buttons.Add(new abxSimpleButton { Id = NewId, Index = 1, Title = "Neu", ForButtonBar = true });
            var more = new abxDropDownButton { Id = Guid.NewGuid(), Index = 2, Title = "Mehr", ForButtonBar = true, ForMenu = true };
            more.ChildButtons.Add(new abxSimpleButton { Id = Guid.NewGuid(), Title = "Export", ForMenu = true });
            Buttons.Add(more);
        }

        /// <summary>
        /// Returns the base wrapper's _control field.
        /// </summary>
        public KundenControl Hosted => _control;
    }
}
