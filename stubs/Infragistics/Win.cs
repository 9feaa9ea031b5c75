// Stand-in for Infragistics.Win (the core of the Infragistics WinForms suite): value lists,
// appearances, embeddable editors and the enums that the project's designers set.
// Look-and-feel values are only kept.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace Infragistics.Win
{
    public enum DefaultableBoolean { Default, True, False }
    public enum AutoCompleteMode { Default, None, Append, Suggest, SuggestAppend }
    public enum DropDownStyle { Default, DropDown, DropDownList }
    public enum UIElementBorderStyle { Default, None, Solid, Dotted, Dashed, Raised, Inset, RaisedSoft, InsetSoft, Etched, Rounded1, Rounded4 }
    public enum GradientStyle { Default, None, Vertical, Horizontal, BackwardDiagonal, ForwardDiagonal, Elliptical, Rectangular, Circular, VerticalBump, HorizontalBump, GlassTop37, GlassTop50 }
    public enum GradientAlignment { Default, Element, Client, Container, Form }
    public enum HeaderStyle { Default, Standard, XPThemed, WindowsXPCommand, WindowsVista }
    public enum HAlign { Default, Left, Center, Right }
    public enum VAlign { Default, Top, Middle, Bottom }
    public enum TextTrimming { Default, None, Character, Word, EllipsisCharacter, EllipsisWord, EllipsisPath }
    public enum ButtonDisplayStyle { Always, OnMouseEnter, OnMouseHover, OnCellActivate, OnRowActivate, Never }

    /// <summary>One entry of a value list: the value stored and the text shown.</summary>
    public class ValueListItem
    {
        private string displayText;

        public ValueListItem() { }
        public ValueListItem(object dataValue) { DataValue = dataValue; }
        public ValueListItem(object dataValue, string displayText) { DataValue = dataValue; this.displayText = displayText; }

        public object DataValue { get; set; }
        public object Tag { get; set; }
        public Appearance Appearance { get; set; } = new Appearance();

        /// <summary>The text shown; without one, the value's text.</summary>
        public string DisplayText
        {
            get { return displayText ?? (DataValue == null ? "" : DataValue.ToString()); }
            set { displayText = value; }
        }

        public override string ToString() { return DisplayText; }
    }

    /// <summary>The items of a value list or combo editor; tells its owner of every change.</summary>
    public class ValueListItemsCollection : IList, IEnumerable<ValueListItem>
    {
        private readonly List<ValueListItem> items = new List<ValueListItem>();

        internal event EventHandler Changed;

        private void OnChanged() { Changed?.Invoke(this, EventArgs.Empty); }

        public int Count { get { return items.Count; } }
        public ValueListItem this[int index] { get { return items[index]; } }
        object IList.this[int index] { get { return items[index]; } set { items[index] = ToItem(value); OnChanged(); } }

        private static ValueListItem ToItem(object value)
        {
            return value as ValueListItem ?? new ValueListItem(value);
        }

        public ValueListItem Add(ValueListItem item) { items.Add(item); OnChanged(); return item; }
        public ValueListItem Add(object dataValue) { return Add(ToItem(dataValue)); }
        public ValueListItem Add(object dataValue, string displayText) { return Add(new ValueListItem(dataValue, displayText)); }
        int IList.Add(object value) { Add(ToItem(value)); return items.Count - 1; }
        public void AddRange(ValueListItem[] range) { items.AddRange(range); OnChanged(); }
        public void Insert(int index, ValueListItem item) { items.Insert(index, item); OnChanged(); }
        void IList.Insert(int index, object value) { Insert(index, ToItem(value)); }
        public void Remove(ValueListItem item) { if (items.Remove(item)) OnChanged(); }
        void IList.Remove(object value) { Remove(value as ValueListItem); }
        public void RemoveAt(int index) { items.RemoveAt(index); OnChanged(); }
        public void Clear() { items.Clear(); OnChanged(); }
        public bool Contains(ValueListItem item) { return items.Contains(item); }
        bool IList.Contains(object value) { return items.Contains(value as ValueListItem); }
        public int IndexOf(ValueListItem item) { return items.IndexOf(item); }
        int IList.IndexOf(object value) { return items.IndexOf(value as ValueListItem); }
        public bool IsReadOnly { get { return false; } }
        public bool IsFixedSize { get { return false; } }
        public object SyncRoot { get { return this; } }
        public bool IsSynchronized { get { return false; } }
        public void CopyTo(Array array, int index) { ((ICollection)items).CopyTo(array, index); }
        public IEnumerator<ValueListItem> GetEnumerator() { return items.ToList().GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    /// <summary>A list of value/text pairs, as combos and grid cells offer them.</summary>
    public class ValueList
    {
        public ValueList() { }
        public ValueListItemsCollection ValueListItems { get; } = new ValueListItemsCollection();
        public string Key { get; set; }
        public object Tag { get; set; }

        /// <summary>Index of the first item whose text equals the given text, or -1.</summary>
        public int FindStringExact(string text)
        {
            for (int i = 0; i < ValueListItems.Count; i++)
                if (string.Equals(ValueListItems[i].DisplayText, text, StringComparison.CurrentCultureIgnoreCase))
                    return i;
            return -1;
        }

        /// <summary>The first item whose value equals the given value, or null.</summary>
        public ValueListItem FindByDataValue(object dataValue)
        {
            foreach (ValueListItem item in ValueListItems)
                if (Equals(item.DataValue, dataValue) || (item.DataValue != null && dataValue != null && item.DataValue.ToString() == dataValue.ToString()))
                    return item;
            return null;
        }
    }

    /// <summary>Font settings of an appearance; values kept.</summary>
    public class FontData
    {
        private readonly Appearance owner;
        private DefaultableBoolean bold;

        public FontData() { }
        internal FontData(Appearance owner) { this.owner = owner; }

        public string BoldAsString { get { return bold.ToString(); } set { Bold = Appearance.Parse<DefaultableBoolean>(value); } }
        /// <summary>
        /// ItalicAsString and UnderlineAsString are separate strings here that never change Italic,
        /// unlike Infragistics, where these string forms set the same font values as the typed
        /// properties.
        /// </summary>
        public string ItalicAsString { get; set; } = "Default";
        public string UnderlineAsString { get; set; } = "Default";
        public DefaultableBoolean Bold { get { return bold; } set { bold = value; owner?.OnChanged(); } }
        public DefaultableBoolean Italic { get; set; }
        public string Name { get; set; }
        public float SizeInPoints { get; set; }
        public string ForceApplyResources { get; set; } = "";
    }

    /// <summary>Look-and-feel of an element. Colours, images and alignment are kept; controls that
    /// show them read BackColor, ForeColor, Image and the font's bold setting.</summary>
    public class Appearance
    {
        public Appearance() { FontData = new FontData(this); }
        public Appearance(string key) : this() { Key = key; }
        public string Key { get; set; }
        private Color backColor = Color.Empty, foreColor = Color.Empty;
        private HAlign textHAlign;

        /// <summary>Raised when a value that a shown control reads changes.</summary>
        internal event EventHandler Changed;
        internal void OnChanged() { Changed?.Invoke(this, EventArgs.Empty); }

        public Color BackColor { get { return backColor; } set { backColor = value; OnChanged(); } }
        public Color BackColor2 { get; set; } = Color.Empty;
        public Color BorderColor { get; set; } = Color.Empty;
        public Color ForeColor { get { return foreColor; } set { foreColor = value; OnChanged(); } }
        public GradientStyle BackGradientStyle { get; set; }
        public GradientAlignment BackGradientAlignment { get; set; }
        public FontData FontData { get; }
        public string ForceApplyResources { get; set; } = "";
        public object Image { get; set; }
        public object ImageBackground { get; set; }
        public HAlign ImageHAlign { get; set; }
        public VAlign ImageVAlign { get; set; }
        public HAlign TextHAlign { get { return textHAlign; } set { textHAlign = value; OnChanged(); } }
        public VAlign TextVAlign { get; set; }
        public string TextHAlignAsString { get { return TextHAlign.ToString(); } set { TextHAlign = Parse<HAlign>(value); } }
        public string TextVAlignAsString { get { return TextVAlign.ToString(); } set { TextVAlign = Parse<VAlign>(value); } }
        public TextTrimming TextTrimming { get; set; }

        /// <summary>An "...AsString" value; empty or unknown text means Default.</summary>
        internal static T Parse<T>(string value) where T : struct
        {
            T result;
            return Enum.TryParse(value, true, out result) ? result : default(T);
        }

        internal bool IsBold { get { return FontData.Bold == DefaultableBoolean.True; } }
    }

    /// <summary>An element of a control's surface; a grid answers which row and column lie under a point.</summary>
    public class UIElement
    {
        private readonly Func<Point, UIElement> elementFromPoint;
        private readonly Func<Type, object> context;

        public UIElement(Func<Point, UIElement> elementFromPoint, Func<Type, object> context)
        {
            this.elementFromPoint = elementFromPoint;
            this.context = context;
        }

        public UIElement ElementFromPoint(Point point) { return elementFromPoint == null ? null : elementFromPoint(point); }
        public object GetContext(Type type) { return context == null ? null : context(type); }
        /// <summary>
        /// The flag is ignored here and the same context comes back either way, unlike
        /// Infragistics, where true also searches the contexts of the parent elements.
        /// </summary>
        public object GetContext(Type type, bool checkParentElementContexts) { return GetContext(type); }
    }

    /// <summary>An editor that a grid cell uses: its owner's settings give the data type, the
    /// mask and the value list. The grid shows it with the nearest DataGridView cell.</summary>
    public abstract class EmbeddableEditorBase
    {
        protected EmbeddableEditorBase(UltraWinEditors.DefaultEditorOwner owner) { Owner = owner ?? new UltraWinEditors.DefaultEditorOwner(); }
        public UltraWinEditors.DefaultEditorOwner Owner { get; }
        internal UltraWinEditors.DefaultEditorOwnerSettings Settings { get { return Owner.Settings; } }
    }

    public class EditorWithText : EmbeddableEditorBase
    {
        public EditorWithText() : base(null) { }
        public EditorWithText(UltraWinEditors.DefaultEditorOwner owner) : base(owner) { }
    }

    public class EditorWithMask : EmbeddableEditorBase
    {
        public EditorWithMask() : base(null) { }
        public EditorWithMask(UltraWinEditors.DefaultEditorOwner owner) : base(owner) { }
    }

    public class EditorWithCombo : EmbeddableEditorBase
    {
        public EditorWithCombo() : base(null) { }
        public EditorWithCombo(UltraWinEditors.DefaultEditorOwner owner) : base(owner) { }
    }

    public class DateTimeEditor : EmbeddableEditorBase
    {
        public DateTimeEditor() : base(null) { }
        public DateTimeEditor(UltraWinEditors.DefaultEditorOwner owner) : base(owner) { }
    }

    public class CheckEditor : EmbeddableEditorBase
    {
        public CheckEditor() : base(null) { }
        public CheckEditor(UltraWinEditors.DefaultEditorOwner owner) : base(owner) { }
        /// <summary>
        /// ThreeState is only kept here, unlike Infragistics, where it lets the check editor hold
        /// an indeterminate state.
        /// </summary>
        public bool ThreeState { get; set; }
    }
}
