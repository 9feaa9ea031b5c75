// Stand-in for Infragistics.Win.UltraWinTabControl (Infragistics WinForms suite): UltraTabControl is
// a WinForms TabControl whose TabPages are the pages of its visible tabs; shared controls move to
// the selected page.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinTabControl
{
    public enum UltraTabControlStyle { Default, Flat, Office2003, PropertyPage, StateButtons, Wizard, VisualStudio2005, Excel, Office2007Ribbon, NotePage }

    public class SelectedTabChangingEventArgs : CancelEventArgs
    {
        public SelectedTabChangingEventArgs(UltraTab tab) { Tab = tab; }
        public UltraTab Tab { get; }
    }

    public class SelectedTabChangedEventArgs : EventArgs
    {
        public SelectedTabChangedEventArgs(UltraTab previousSelectedTab, UltraTab tab) { PreviousSelectedTab = previousSelectedTab; Tab = tab; }
        public UltraTab PreviousSelectedTab { get; }
        public UltraTab Tab { get; }
    }

    public delegate void SelectedTabChangingEventHandler(object sender, SelectedTabChangingEventArgs e);
    public delegate void SelectedTabChangedEventHandler(object sender, SelectedTabChangedEventArgs e);

    /// <summary>A page of a tab: a TabPage.</summary>
    public class UltraTabPageControl : TabPage
    {
        public UltraTab Tab { get; internal set; }
    }

    /// <summary>The page holding the controls that every tab shows; never shown as a tab.</summary>
    public class UltraTabSharedControlsPage : Panel { }

    public class ExcludedSharedControlsCollection : List<Control>
    {
        public void AddRange(Control[] controls) { base.AddRange(controls); }
    }

    public class UltraTab
    {
        private string text = "";
        private bool visible = true;
        private UltraTabPageControl page;

        public UltraTab() { }
        public UltraTab(string key, string text) { Key = key; Text = text; }

        internal UltraTabControl Control { get; set; }
        public string Key { get; set; } = "";
        public object Tag { get; set; }
        public string ForceApplyResources { get; set; } = "";
        /// <summary>
        /// Enabled is only kept here, so a tab set to false can still be selected and is not greyed
        /// out, unlike Infragistics, where a disabled tab cannot be selected.
        /// </summary>
        public bool Enabled { get; set; } = true;
        /// <summary>
        /// The tab's Appearance is only kept here and does not change how its header is drawn,
        /// unlike Infragistics, which draws the tab header with it.
        /// </summary>
        public Appearance Appearance { get; set; } = new Appearance();
        public ExcludedSharedControlsCollection ExcludedSharedControls { get; } = new ExcludedSharedControlsCollection();
        public int Index { get { return Control == null ? -1 : Control.Tabs.IndexOf(this); } }

        public string Text { get { return text; } set { text = value ?? ""; if (page != null) page.Text = text; } }

        public UltraTabPageControl TabPage
        {
            get { return page; }
            set { page = value; if (value != null) { value.Tab = this; value.Text = text; } Control?.SyncPages(); }
        }

        public bool Visible { get { return visible; } set { visible = value; Control?.SyncPages(); } }
        public bool Selected { get { return Control != null && Control.SelectedTab == this; } }
    }

    public class UltraTabsCollection : IEnumerable<UltraTab>
    {
        private readonly UltraTabControl owner;
        private readonly List<UltraTab> tabs = new List<UltraTab>();

        internal UltraTabsCollection(UltraTabControl owner) { this.owner = owner; }

        public int Count { get { return tabs.Count; } }
        public UltraTab this[int index] { get { return tabs[index]; } }
        public UltraTab this[string key]
        {
            get
            {
                UltraTab tab = tabs.Find(t => string.Equals(t.Key, key, StringComparison.OrdinalIgnoreCase));
                if (tab == null) throw new ArgumentException("Key not found: " + key, nameof(key));
                return tab;
            }
        }

        public bool Exists(string key) { return tabs.Exists(t => string.Equals(t.Key, key, StringComparison.OrdinalIgnoreCase)); }
        public int IndexOf(UltraTab tab) { return tabs.IndexOf(tab); }
        public UltraTab Add(string key, string text) { var tab = new UltraTab(key, text); AddRange(new[] { tab }); return tab; }
        public void AddRange(UltraTab[] range)
        {
            foreach (UltraTab tab in range)
            {
                tab.Control = owner;
                if (tab.TabPage == null) tab.TabPage = new UltraTabPageControl();
                tabs.Add(tab);
            }
            owner.SyncPages();
        }
        public IEnumerator<UltraTab> GetEnumerator() { return tabs.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    /// <summary>The tab control. Pages added to Controls wait until a tab names them; a hidden
    /// tab's page is taken out of the TabControl. The Wizard style hides the tab headers.</summary>
    public class UltraTabControl : TabControl, ISupportInitialize
    {
        private UltraTabControlStyle style;
        private UltraTab previous;
        private int suppress;
        private bool initializing;

        public UltraTabControl()
        {
            Tabs = new UltraTabsCollection(this);
            Selecting += OnSelecting;
            SelectedIndexChanged += OnSelectedIndexChanged;
        }

        protected override Control.ControlCollection CreateControlsInstance() { return new TabControls(this); }

        /// <summary>Keeps the shared page and the pages of no tab out of the TabControl.</summary>
        private class TabControls : TabControl.ControlCollection
        {
            private readonly UltraTabControl owner;
            public TabControls(UltraTabControl owner) : base(owner) { this.owner = owner; }
            public override void Add(Control value)
            {
                if (value is UltraTabSharedControlsPage shared) { owner.SharedControlsPage = shared; return; }
                if (value is UltraTabPageControl page && (page.Tab == null || !page.Tab.Visible || owner.suppressAdd == 0)) return;
                base.Add(value);
            }
        }

        private int suppressAdd;

        public UltraTabsCollection Tabs { get; }
        public List<Control> SharedControls { get; } = new List<Control>();
        public UltraTabSharedControlsPage SharedControlsPage { get; set; }
        /// <summary>
        /// UseAppStyling and UseOsThemes are only kept here and change nothing that is drawn,
        /// unlike Infragistics, where they decide whether application styling and operating-system
        /// themes apply.
        /// </summary>
        public bool UseAppStyling { get; set; } = true;
        public bool UseOsThemes { get; set; }

        public UltraTabControlStyle Style
        {
            get { return style; }
            set
            {
                // Only Wizard changes anything here: it turns the WinForms headers into flat
                // buttons one pixel high. Every other style keeps the plain TabControl look,
                // whereas Infragistics draws each style in its own way.
                style = value;
                if (value == UltraTabControlStyle.Wizard)
                {
                    Appearance = TabAppearance.FlatButtons;
                    SizeMode = TabSizeMode.Fixed;
                    ItemSize = new Size(0, 1);
                }
            }
        }

        /// <summary>Puts the pages of the visible tabs into the TabControl, in tab order.</summary>
        internal void SyncPages()
        {
            UltraTab selected = SelectedTab;
            List<TabPage> wanted = Tabs.Where(t => t.Visible && t.TabPage != null).Select(t => (TabPage)t.TabPage).ToList();
            if (TabPages.Cast<TabPage>().SequenceEqual(wanted)) return;
            suppress++;
            suppressAdd++;
            try
            {
                TabPages.Clear();
                foreach (TabPage page in wanted) TabPages.Add(page);
                if (selected != null && selected.Visible) base.SelectedTab = selected.TabPage;
            }
            finally { suppressAdd--; suppress--; }
            if (SelectedTab != selected) OnSelectedIndexChanged(this, EventArgs.Empty);
        }

        public new UltraTab SelectedTab
        {
            get { return (base.SelectedTab as UltraTabPageControl)?.Tab; }
            set
            {
                if (value == null || value == SelectedTab) return;
                if (!initializing)
                {
                    var args = new SelectedTabChangingEventArgs(value);
                    SelectedTabChanging?.Invoke(this, args);
                    if (args.Cancel) return;
                }
                if (!value.Visible) return;
                suppress++;
                try { base.SelectedTab = value.TabPage; }
                finally { suppress--; }
                OnSelectedIndexChanged(this, EventArgs.Empty);
            }
        }

        public UltraTab ActiveTab { get { return SelectedTab; } set { SelectedTab = value; } }

        public event SelectedTabChangingEventHandler SelectedTabChanging;
        public event SelectedTabChangedEventHandler SelectedTabChanged;

        private void OnSelecting(object sender, TabControlCancelEventArgs e)
        {
            if (suppress > 0 || initializing) return;
            UltraTab tab = (e.TabPage as UltraTabPageControl)?.Tab;
            if (tab == null) return;
            var args = new SelectedTabChangingEventArgs(tab);
            SelectedTabChanging?.Invoke(this, args);
            e.Cancel = args.Cancel;
        }

        private void OnSelectedIndexChanged(object sender, EventArgs e)
        {
            UltraTab tab = SelectedTab;
            if (tab == previous || suppress > 0) return;
            UltraTab before = previous;
            previous = tab;
            MoveSharedControls();
            if (!initializing && tab != null) SelectedTabChanged?.Invoke(this, new SelectedTabChangedEventArgs(before, tab));
        }

        /// <summary>The shared controls go onto the selected page, except those its tab excludes.</summary>
        private void MoveSharedControls()
        {
            UltraTab tab = SelectedTab;
            foreach (Control control in SharedControls)
            {
                Control target = tab != null && !tab.ExcludedSharedControls.Contains(control) ? (Control)tab.TabPage : SharedControlsPage;
                if (target != null && control.Parent != target) target.Controls.Add(control);
                control.BringToFront();
            }
        }

        public void BeginInit() { initializing = true; }
        public void EndInit()
        {
            initializing = false;
            SyncPages();
            previous = SelectedTab;
            MoveSharedControls();
        }
    }
}
