// Stand-in for DevExpress (DevExpress.XtraLayout): a panel that lays out its items. Items with a
// designed Location and Size keep them (right and bottom edge items stretch with the panel);
// without sizes they are stacked one below the other. Item captions, group frames, separators
// and tab headers are painted by the panel; a click on a tab header opens that tab.
using System;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using DevExpress.Utils;
using DevExpress.XtraEditors;

namespace DevExpress.XtraLayout
{
    /// <summary>
    /// Lays out and paints items itself on a plain WinForms Panel, drawing captions, frames and tab
    /// headers as plain text and ControlDark lines, whereas DevExpress paints layout items with its
    /// skins; the panel's layout runs from Root through each group's Arrange, and a click reaches
    /// tab headers through Click.
    /// </summary>
    public class LayoutControl : Panel, IStyleController, ISupportInitialize
    {
        private LayoutControlGroup root;

        public LayoutControl()
        {
            DoubleBuffered = true;
            Root = new LayoutControlGroup { Name = "Root", GroupBordersVisible = false, TextVisible = false };
        }

        public LayoutControlGroup Root
        {
            get => root;
            set
            {
                if (root != null) root.OwnerControl = null;
                root = value;
                if (root != null) root.OwnerControl = this;
                PerformLayout();
            }
        }

        protected override void OnLayout(LayoutEventArgs levent)
        {
            base.OnLayout(levent);
            if (root == null) return;
            root.Arrange(new Rectangle(Point.Empty, ClientSize), true);
            Invalidate();
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            root?.Paint(e.Graphics, Font, ForeColor);
        }

        protected override void OnMouseClick(MouseEventArgs e)
        {
            base.OnMouseClick(e);
            root?.Click(e.Location);
        }

        void ISupportInitialize.BeginInit() { }
        void ISupportInitialize.EndInit() => PerformLayout();
    }

    public abstract class BaseLayoutItem : Component, ISupportInitialize
    {
        private string text = string.Empty;
        private bool textVisible = true;

        public string Name { get; set; }
        public Point Location { get; set; }
        public Size Size { get; set; }
        public Size TextSize { get; set; }
        /// <summary>
        /// Only kept: nothing in this stub reads it, so items are never highlighted on hover,
        /// unlike DevExpress, which highlights an item under the mouse when this is true.
        /// </summary>
        public bool AllowHotTrack { get; set; } = true;

        public string Text { get => text; set { text = value ?? string.Empty; OwnerControl?.Invalidate(); } }
        public bool TextVisible { get => textVisible; set { textVisible = value; OwnerControl?.PerformLayout(); } }

        /// <summary>Where the last layout put the item, in the panel's client coordinates.</summary>
        internal Rectangle Bounds { get; set; }
        internal BaseLayoutItem Parent { get; set; }
        private LayoutControl owner;
        internal LayoutControl OwnerControl { get => owner ?? Parent?.OwnerControl; set => owner = value; }

        internal abstract void Arrange(Rectangle bounds, bool shown);
        internal virtual int PreferredHeight => 24;
        internal virtual void Paint(Graphics g, Font font, Color color) { }
        internal virtual void Click(Point p) { }

        internal int CaptionWidth(Font font)
        {
            if (!TextVisible) return 0;
            var measured = string.IsNullOrEmpty(Text) ? 0 : TextRenderer.MeasureText(Text, font).Width;
            return Math.Max(TextSize.Width, measured) + 5;
        }

        void ISupportInitialize.BeginInit() { }
        void ISupportInitialize.EndInit() { }
    }

    /// <summary>An item that places one control, with its caption to the left.</summary>
    public class LayoutControlItem : BaseLayoutItem
    {
        private Control control;

        public Control Control
        {
            get => control;
            set { control = value; OwnerControl?.PerformLayout(); }
        }

        internal override int PreferredHeight => control == null ? 24 : control.Height + 4;

        internal override void Arrange(Rectangle bounds, bool shown)
        {
            Bounds = bounds;
            if (control == null) return;
            var panel = OwnerControl;
            if (panel != null && control.Parent != panel) panel.Controls.Add(control);
            var captionWidth = CaptionWidth(panel?.Font ?? Control.DefaultFont);
            var area = Rectangle.Inflate(new Rectangle(bounds.X + captionWidth, bounds.Y, bounds.Width - captionWidth, bounds.Height), -2, -2);
            control.SetBounds(area.X, area.Y, Math.Max(area.Width, 0), Math.Max(area.Height, 0));
            control.Visible = shown;
        }

        internal override void Paint(Graphics g, Font font, Color color)
        {
            if (!TextVisible || string.IsNullOrEmpty(Text) || control == null || !control.Visible) return;
            var rect = new Rectangle(Bounds.X, Bounds.Y, CaptionWidth(font), Bounds.Height);
            TextRenderer.DrawText(g, Text, font, rect, color, TextFormatFlags.VerticalCenter | TextFormatFlags.Left | TextFormatFlags.SingleLine);
        }
    }

    public class EmptySpaceItem : BaseLayoutItem
    {
        public EmptySpaceItem() { TextVisible = false; }
        internal override int PreferredHeight => 10;
        internal override void Arrange(Rectangle bounds, bool shown) => Bounds = bounds;
    }

    public class SimpleSeparator : BaseLayoutItem
    {
        public SimpleSeparator() { TextVisible = false; }
        internal override int PreferredHeight => 6;
        internal bool Shown { get; private set; }

        internal override void Arrange(Rectangle bounds, bool shown) { Bounds = bounds; Shown = shown; }

        internal override void Paint(Graphics g, Font font, Color color)
        {
            if (!Shown) return;
            var y = Bounds.Y + Bounds.Height / 2;
            g.DrawLine(SystemPens.ControlDark, Bounds.Left + 2, y, Bounds.Right - 2, y);
        }
    }

    public class LayoutItemCollection : Collection<BaseLayoutItem>
    {
        private readonly BaseLayoutItem owner;
        internal LayoutItemCollection(BaseLayoutItem owner) { this.owner = owner; }

        public void AddRange(BaseLayoutItem[] items)
        {
            foreach (var item in items) Add(item);
        }

        protected override void InsertItem(int index, BaseLayoutItem item)
        {
            base.InsertItem(index, item);
            item.Parent = owner;
            owner.OwnerControl?.PerformLayout();
        }

        protected override void RemoveItem(int index)
        {
            this[index].Parent = null;
            base.RemoveItem(index);
            owner.OwnerControl?.PerformLayout();
        }
    }

    /// <summary>A group of items, framed with its caption when its borders are visible.</summary>
    public class LayoutControlGroup : BaseLayoutItem
    {
        public LayoutControlGroup() { Items = new LayoutItemCollection(this); }

        public LayoutItemCollection Items { get; }
        public bool GroupBordersVisible { get; set; } = true;
        public DefaultBoolean EnableIndentsWithoutBorders { get; set; } = DefaultBoolean.Default;
        /// <summary>
        /// Only kept: every framed group is drawn as the same rectangle with a bold caption
        /// whatever this holds, whereas DevExpress paints the group in the chosen style.
        /// </summary>
        public GroupStyle GroupStyle { get; set; }
        internal bool Shown { get; private set; }

        private bool IsRoot => Parent == null;
        private bool IsTabPage => Parent is TabbedControlGroup;

        private Padding ContentPadding
        {
            get
            {
                if (IsTabPage) return new Padding(8);
                if (GroupBordersVisible) return new Padding(8, TextVisible ? 26 : 8, 8, 8);
                return IsRoot || EnableIndentsWithoutBorders == DefaultBoolean.True ? new Padding(10) : Padding.Empty;
            }
        }

        internal override int PreferredHeight
        {
            get
            {
                var items = Items.ToList();
                var designed = items.Count > 0 && items.All(i => !i.Size.IsEmpty);
                var content = designed ? items.Max(i => i.Location.Y + i.Size.Height) : items.Sum(i => i.PreferredHeight);
                return content + ContentPadding.Vertical;
            }
        }

        internal override void Arrange(Rectangle bounds, bool shown)
        {
            Bounds = bounds;
            Shown = shown;
            var pad = ContentPadding;
            var content = new Rectangle(bounds.X + pad.Left, bounds.Y + pad.Top,
                Math.Max(bounds.Width - pad.Horizontal, 0), Math.Max(bounds.Height - pad.Vertical, 0));
            ArrangeItems(Items, content, shown);
        }

        internal static void ArrangeItems(Collection<BaseLayoutItem> items, Rectangle content, bool shown)
        {
            if (items.Count == 0) return;
            if (items.All(i => !i.Size.IsEmpty))
            {
                var right = items.Max(i => i.Location.X + i.Size.Width);
                var bottom = items.Max(i => i.Location.Y + i.Size.Height);
                foreach (var item in items)
                {
                    var r = new Rectangle(content.X + item.Location.X, content.Y + item.Location.Y, item.Size.Width, item.Size.Height);
                    if (item.Location.X + item.Size.Width == right) r.Width = Math.Max(content.Right - r.X, item.Size.Width);
                    if (item.Location.Y + item.Size.Height == bottom) r.Height = Math.Max(content.Bottom - r.Y, item.Size.Height);
                    item.Arrange(r, shown);
                }
                return;
            }
            var y = content.Y;
            foreach (var item in items)
            {
                var h = item.PreferredHeight;
                item.Arrange(new Rectangle(content.X, y, content.Width, h), shown);
                y += h;
            }
        }

        internal override void Paint(Graphics g, Font font, Color color)
        {
            if (Shown && GroupBordersVisible && !IsTabPage)
            {
                var frame = Rectangle.Inflate(Bounds, -2, -2);
                g.DrawRectangle(SystemPens.ControlDark, frame);
                if (TextVisible && Text.Length > 0)
                {
                    var caption = new Rectangle(frame.X + 6, frame.Y + 2, frame.Width - 12, 20);
                    using (var bold = new Font(font, FontStyle.Bold))
                        TextRenderer.DrawText(g, Text, bold, caption, color, TextFormatFlags.VerticalCenter | TextFormatFlags.Left);
                }
            }
            foreach (var item in Items) item.Paint(g, font, color);
        }

        internal override void Click(Point p)
        {
            foreach (var item in Items) item.Click(p);
        }
    }

    /// <summary>Groups shown as tabs: a row of headers, and the items of the selected tab below.</summary>
    public class TabbedControlGroup : BaseLayoutItem
    {
        private const int HeaderHeight = 24;
        private int selectedTabPageIndex;

        public TabbedControlGroup() { TabPages = new LayoutItemCollection(this); }

        public LayoutItemCollection TabPages { get; }

        public int SelectedTabPageIndex
        {
            get => selectedTabPageIndex;
            set { selectedTabPageIndex = value; OwnerControl?.PerformLayout(); }
        }

        internal bool Shown { get; private set; }

        internal override int PreferredHeight =>
            HeaderHeight + (TabPages.Count == 0 ? 0 : TabPages.Max(p => p.PreferredHeight));

        internal override void Arrange(Rectangle bounds, bool shown)
        {
            Bounds = bounds;
            Shown = shown;
            var page = new Rectangle(bounds.X, bounds.Y + HeaderHeight, bounds.Width, Math.Max(bounds.Height - HeaderHeight, 0));
            for (var i = 0; i < TabPages.Count; i++)
                TabPages[i].Arrange(page, shown && i == selectedTabPageIndex);
        }

        private Rectangle HeaderBounds(int index, Font font)
        {
            var x = Bounds.X + 2;
            for (var i = 0; i < index; i++) x += TextRenderer.MeasureText(TabPages[i].Text, font).Width + 16;
            return new Rectangle(x, Bounds.Y + 2, TextRenderer.MeasureText(TabPages[index].Text, font).Width + 16, HeaderHeight - 2);
        }

        internal override void Paint(Graphics g, Font font, Color color)
        {
            if (!Shown) return;
            for (var i = 0; i < TabPages.Count; i++)
            {
                var header = HeaderBounds(i, font);
                if (i == selectedTabPageIndex) g.FillRectangle(SystemBrushes.Window, header);
                g.DrawRectangle(SystemPens.ControlDark, header);
                TextRenderer.DrawText(g, TabPages[i].Text, font, header, color, TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter);
            }
            g.DrawRectangle(SystemPens.ControlDark, Bounds.X + 2, Bounds.Y + HeaderHeight, Bounds.Width - 4, Bounds.Height - HeaderHeight - 2);
            if (selectedTabPageIndex >= 0 && selectedTabPageIndex < TabPages.Count)
                TabPages[selectedTabPageIndex].Paint(g, font, color);
        }

        internal override void Click(Point p)
        {
            if (!Shown) return;
            var font = OwnerControl?.Font ?? Control.DefaultFont;
            for (var i = 0; i < TabPages.Count; i++)
                if (HeaderBounds(i, font).Contains(p)) { SelectedTabPageIndex = i; return; }
            if (selectedTabPageIndex >= 0 && selectedTabPageIndex < TabPages.Count)
                TabPages[selectedTabPageIndex].Click(p);
        }
    }
}
