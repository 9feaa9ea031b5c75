/*
 * Builds a form around one or more wrapped controls. The constructor places the content, then
 * gathers the buttons of every wrapper into a button bar and a menu, tagging each item with its
 * button's Id so that ChangeButtonText and ChangeButtonEnabled can find it again, also inside
 * submenus. The first wrapper supplies the caption and the title, and decides whether the title,
 * the bar and the menu are shown. Load, Shown and FormClosing are passed on to each wrapped
 * control that implements IAbxControl.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using DevExpress.XtraEditors;
using renralin.core.Contracts;
using renralin.core.Models;

namespace renralin.core.Views
{
    /// <summary>
    /// The template view of a plugin's list: the wrapped control fills the form, under its title, its
    /// menu and its button bar. A wrapped IAbxControl is initialized with this form as its host when
    /// the form loads, and is told when it is shown and when it closes.
    /// </summary>
    public class abxListElement : XtraForm, IAbxHost
    {
        private readonly abxControlWrapper[] _wrappers;
        private readonly Label _title = new Label { Dock = DockStyle.Top, Height = 28, Font = new System.Drawing.Font(Control.DefaultFont.FontFamily, 12f) };
        private readonly ToolStrip _buttonBar = new ToolStrip { Dock = DockStyle.Top };
        private readonly MenuStrip _menu = new MenuStrip { Dock = DockStyle.Top };
        private WaitProvider _waiter;

        public abxListElement(abxControlWrapper control) : this(Fill(control.Control), control) { }

        protected abxListElement(Control content, params abxControlWrapper[] wrappers)
        {
            _wrappers = wrappers;
            var main = wrappers[0];
            Text = main.Title;
            _title.Text = main.Title;
            Controls.Add(content);
            // A wrapper with null Buttons adds none. OrderBy is stable, so buttons with equal
            // Index keep the wrapper order. A button marked for both places gets two separate
            // items.
            foreach (var b in wrappers.SelectMany(w => w.Buttons ?? new List<IAbxControlButton>()).OrderBy(b => b.Index))
            {
                if (b.ForButtonBar) _buttonBar.Items.Add(CreateItem(b, true));
                if (b.ForMenu) _menu.Items.Add(CreateItem(b, false));
            }
            // Top-docked controls added later sit above earlier ones, so with everything shown the
            // order from the top is menu, button bar, title, then the filled content.
            if (!main.HideTitle) Controls.Add(_title);
            if (!main.HideButtonBar) Controls.Add(_buttonBar);
            if (!main.HideMenu) Controls.Add(_menu);
        }

        protected static Control Fill(Control control)
        {
            control.Dock = DockStyle.Fill;
            return control;
        }

        private static ToolStripItem CreateItem(IAbxControlButton button, bool bar)
        {
            var children = button.ChildButtons ?? new List<IAbxControlButton>();
            // In the menu every button becomes a menu item. On the bar, a button with children
            // becomes a drop-down and one without becomes a plain button. Only the first two kinds
            // receive children, and both derive from ToolStripDropDownItem, so the cast below
            // holds.
            ToolStripItem item = !bar ? new ToolStripMenuItem(button.Title)
                : children.Any() ? new ToolStripDropDownButton(button.Title) : (ToolStripItem)new ToolStripButton(button.Title);
            foreach (var child in children.OrderBy(c => c.Index))
                ((ToolStripDropDownItem)item).DropDownItems.Add(CreateItem(child, false));
            // Buttons(id) searches for this Tag. Since ids are not checked for uniqueness, every
            // item sharing an Id changes together.
            item.Tag = button.Id;
            item.Click += button.Click;
            item.MouseEnter += button.Enter;
            item.MouseMove += button.Move;
            item.MouseLeave += button.Leave;
            return item;
        }

        private IEnumerable<ToolStripItem> Items(ToolStripItemCollection items) =>
            items.Cast<ToolStripItem>().SelectMany(i => new[] { i }.Concat(i is ToolStripDropDownItem d ? Items(d.DropDownItems) : Enumerable.Empty<ToolStripItem>()));

        private IEnumerable<ToolStripItem> Buttons(Guid id) =>
            Items(_buttonBar.Items).Concat(Items(_menu.Items)).Where(i => i.Tag is Guid g && g == id);

        private IEnumerable<(IAbxControl control, abxControlWrapper wrapper)> Hosted =>
            _wrappers.Where(w => w.Control is IAbxControl).Select(w => ((IAbxControl)w.Control, w));

        protected override void OnLoad(EventArgs e)
        {
            // A new framework is created on each load and shared by all hosted controls of this
            // form.
            var framework = Framework.CreateRenralinFramework();
            foreach (var (control, wrapper) in Hosted)
                control.Initialize(this, framework, wrapper, new FormTag(Tag));
            base.OnLoad(e);
        }

        protected override void OnShown(EventArgs e)
        {
            base.OnShown(e);
            foreach (var (control, _) in Hosted)
                control.Shown();
        }

        protected override void OnFormClosing(FormClosingEventArgs e)
        {
            // Each control can set cancel through its ref parameter and sees what earlier controls
            // set; the result is written back before base raises FormClosing.
            var cancel = e.Cancel;
            foreach (var (control, _) in Hosted)
                control.Closing(ref cancel);
            e.Cancel = cancel;
            base.OnFormClosing(e);
        }

        public void ChangeButtonText(Guid id, string text)
        {
            foreach (var item in Buttons(id)) item.Text = text;
        }

        public void ChangeButtonEnabled(Guid id, bool enabled)
        {
            foreach (var item in Buttons(id)) item.Enabled = enabled;
        }

        public void ChangeTitle(string text) => _title.Text = text;

        public void ChangeText(string text) => Text = text;

        public void ChangeCaption(string text) => Text = text;

        /// <summary>
        /// The WaitProvider is created on first use, so HideWaiter before any ShowWaiter does
        /// nothing.
        /// </summary>
        public void ShowWaiter() => (_waiter ??= new WaitProvider(this)).ShowWaiter();

        public void HideWaiter() => _waiter?.HideWaiter();
    }
}
