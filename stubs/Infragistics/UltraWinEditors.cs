// Stand-in for Infragistics.Win.UltraWinEditors (Infragistics WinForms suite): the editors hand
// their work on to a TextBox, ComboBox, CheckBox, RadioButtons or PictureBox inside them, with
// editor buttons as small Buttons at their right.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinEditors
{
    /// <summary>
    /// Each editor places one WinForms control, handed in by its constructor, docked to fill it,
    /// and re-raises that control's key, mouse, click and text events as its own. Its typed
    /// properties read and write straight through to that control. Right-hand buttons are rebuilt
    /// as 22-pixel Buttons in a right-docked panel on every Add or Clear, and each raises
    /// EditorButtonClick with its EditorButton. The combo editor refills its ComboBox from its
    /// ValueList items, holding the refill back between BeginUpdate and EndUpdate, and can build
    /// those items from a bound list through ValueMember and DisplayMember. The owner settings are
    /// plain holders.
    /// </summary>
    public class EditorButton
    {
        public EditorButton() { }
        public EditorButton(string key) { Key = key; }
        public string Key { get; set; } = "";
        public string Text { get; set; }
        public object Tag { get; set; }
        public bool Visible { get; set; } = true;
        public bool Enabled { get; set; } = true;
        public Appearance Appearance { get; set; } = new Appearance();
    }

    public class EditorButtonsCollection : IEnumerable<EditorButton>
    {
        private readonly List<EditorButton> buttons = new List<EditorButton>();
        internal event EventHandler Changed;
        public int Count { get { return buttons.Count; } }
        public EditorButton this[int index] { get { return buttons[index]; } }
        public EditorButton this[string key] { get { return buttons.Find(b => b.Key == key); } }
        public int Add(EditorButton button) { buttons.Add(button); Changed?.Invoke(this, EventArgs.Empty); return buttons.Count - 1; }
        public void Clear() { buttons.Clear(); Changed?.Invoke(this, EventArgs.Empty); }
        public IEnumerator<EditorButton> GetEnumerator() { return buttons.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    public class EditorButtonEventArgs : EventArgs
    {
        public EditorButtonEventArgs(EditorButton button, object context) { Button = button; Context = context; }
        public EditorButton Button { get; }
        public object Context { get; }
    }

    public delegate void EditorButtonEventHandler(object sender, EditorButtonEventArgs e);

    /// <summary>Common frame of the editors: one inner WinForms control filling the editor, the
    /// right-hand editor buttons, and the events handed on from the inner control.</summary>
    public abstract class UltraEditorBase : Control, ISupportInitialize
    {
        private readonly Panel buttonPanel = new Panel { Dock = DockStyle.Right, Width = 0 };
        private Appearance appearance = new Appearance();

        protected UltraEditorBase(Control inner)
        {
            SetStyle(ControlStyles.SupportsTransparentBackColor, true);
            Inner = inner;
            inner.Dock = DockStyle.Fill;
            Controls.Add(inner);
            Controls.Add(buttonPanel);
            ButtonsRight.Changed += (s, e) => LayoutButtons();
            inner.KeyPress += (s, e) => OnKeyPress(e);
            inner.KeyDown += (s, e) => OnKeyDown(e);
            inner.KeyUp += (s, e) => OnKeyUp(e);
            inner.TextChanged += (s, e) => OnTextChanged(e);
            inner.Click += (s, e) => OnClick(e);
            inner.DoubleClick += (s, e) => OnDoubleClick(e);
            inner.MouseDown += (s, e) => OnMouseDown(e);
            Size = new Size(100, 21);
        }

        protected Control Inner { get; }

        public EditorButtonsCollection ButtonsRight { get; } = new EditorButtonsCollection();
        /// <summary>
        /// Left-hand buttons are kept but never laid out or shown in this stub, since nothing
        /// listens to their Changed event; the suite draws them at the editor's left.
        /// </summary>
        public EditorButtonsCollection ButtonsLeft { get; } = new EditorButtonsCollection();

        public event EditorButtonEventHandler EditorButtonClick;
        public event EventHandler ValueChanged;

        protected void RaiseValueChanged() { ValueChanged?.Invoke(this, EventArgs.Empty); }

        public Appearance Appearance { get { return appearance; } set { appearance = value ?? new Appearance(); ApplyAppearance(); } }
        /// <summary>
        /// Only stored here; the suite draws the editor's border with it.
        /// </summary>
        public UIElementBorderStyle BorderStyle { get; set; }
        public bool UseAppStyling { get; set; } = true;
        public bool UseOsThemes { get; set; }
        public int NonAutoSizeHeight { get; set; }
        public bool AutoSize { get; set; }
        public Color BackColorInternal { get { return BackColor; } set { BackColor = value; } }

        public override string Text { get { return Inner == null ? base.Text : Inner.Text; } set { if (Inner == null) base.Text = value; else Inner.Text = value; } }

        protected override void OnBackColorChanged(EventArgs e)
        {
            base.OnBackColorChanged(e);
            if (Inner != null && (BackColor.A == 255 || Inner is CheckBox || Inner is Panel || Inner is PictureBox)) Inner.BackColor = BackColor;
        }

        private void ApplyAppearance()
        {
            if (!appearance.BackColor.IsEmpty) Inner.BackColor = appearance.BackColor;
            if (!appearance.ForeColor.IsEmpty) Inner.ForeColor = appearance.ForeColor;
        }

        protected override void OnGotFocus(EventArgs e) { base.OnGotFocus(e); Inner.Focus(); }

        private void LayoutButtons()
        {
            buttonPanel.Controls.Clear();
            int x = 0;
            foreach (EditorButton editorButton in ButtonsRight)
            {
                EditorButton current = editorButton;
                var button = new Button { Width = 22, Dock = DockStyle.Left, Tag = current, TabStop = false };
                if (current.Appearance.Image is Image image) button.Image = image; else button.Text = current.Text ?? "...";
                button.Click += (s, e) => EditorButtonClick?.Invoke(this, new EditorButtonEventArgs(current, null));
                buttonPanel.Controls.Add(button);
                button.BringToFront();
                x += button.Width;
            }
            buttonPanel.Width = x;
        }

        public void BeginInit() { }
        public void EndInit() { }
    }

    public enum ScrollBars { None, Horizontal, Vertical, Both, Default }

    /// <summary>A text editor: a TextBox.</summary>
    public class UltraTextEditor : UltraEditorBase
    {
        public UltraTextEditor() : base(new TextBox { BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle })
        {
            Box.TextChanged += (s, e) => RaiseValueChanged();
        }

        private TextBox Box { get { return (TextBox)Inner; } }

        public object Value { get { return Box.Text; } set { Box.Text = value == null ? "" : value.ToString(); } }
        public bool ReadOnly { get { return Box.ReadOnly; } set { Box.ReadOnly = value; } }
        public bool Multiline { get { return Box.Multiline; } set { Box.Multiline = value; } }
        public bool AcceptsReturn { get { return Box.AcceptsReturn; } set { Box.AcceptsReturn = value; } }
        public int MaxLength { get { return Box.MaxLength; } set { Box.MaxLength = value; } }
        public char PasswordChar { get { return Box.PasswordChar; } set { Box.PasswordChar = value; } }
        public System.Windows.Forms.ScrollBars Scrollbars { get { return Box.ScrollBars; } set { Box.ScrollBars = value; } }
        public void SelectAll() { Box.SelectAll(); }
    }

    /// <summary>A combo editor: a ComboBox listing the editor's value list items.</summary>
    public class UltraComboEditor : UltraEditorBase
    {
        private readonly ValueList valueList = new ValueList();
        private int updating;
        private object dataSource;
        private DropDownStyle dropDownStyle;
        private AutoCompleteMode autoCompleteMode;

        public UltraComboEditor() : base(new ComboBox { FormattingEnabled = false })
        {
            Items.Changed += (s, e) => { if (updating == 0) SyncItems(); };
            Box.SelectedIndexChanged += (s, e) => RaiseValueChanged();
            Box.TextChanged += (s, e) => { if (Box.SelectedIndex < 0) RaiseValueChanged(); };
            Box.DropDownClosed += (s, e) => AfterCloseUp?.Invoke(this, EventArgs.Empty);
        }

        private ComboBox Box { get { return (ComboBox)Inner; } }

        public event EventHandler AfterCloseUp;

        public ValueList ValueList { get { return valueList; } }
        public ValueListItemsCollection Items { get { return valueList.ValueListItems; } }

        public void BeginUpdate() { updating++; Box.BeginUpdate(); }
        public void EndUpdate() { if (updating > 0 && --updating == 0) SyncItems(); Box.EndUpdate(); }

        private void SyncItems()
        {
            object selected = Box.SelectedItem;
            string text = Box.Text;
            Box.BeginUpdate();
            Box.Items.Clear();
            foreach (ValueListItem item in Items) Box.Items.Add(item);
            Box.EndUpdate();
            if (selected != null && Box.Items.Contains(selected)) Box.SelectedItem = selected;
            else if (Box.DropDownStyle != ComboBoxStyle.DropDownList) Box.Text = text;
        }

        public ValueListItem SelectedItem
        {
            get { return Box.SelectedItem as ValueListItem; }
            set { Box.SelectedItem = value; }
        }

        public int SelectedIndex { get { return Box.SelectedIndex; } set { Box.SelectedIndex = value; } }

        /// <summary>The selected item's value; without a selection the typed text.</summary>
        public object Value
        {
            get
            {
                if (SelectedItem != null) return SelectedItem.DataValue;
                return Box.DropDownStyle == ComboBoxStyle.DropDownList || Box.Text == "" ? null : Box.Text;
            }
            set
            {
                ValueListItem item = value == null ? null : valueList.FindByDataValue(value);
                if (item != null) SelectedItem = item;
                else { Box.SelectedIndex = -1; if (Box.DropDownStyle != ComboBoxStyle.DropDownList) Box.Text = value == null ? "" : value.ToString(); }
            }
        }

        /// <summary>A bound list: its rows become the items (value and text from the named members).</summary>
        public object DataSource
        {
            get { return dataSource; }
            set { dataSource = value; LoadDataSource(); }
        }

        public string ValueMember { get; set; }
        public string DisplayMember { get; set; }

        private void LoadDataSource()
        {
            BeginUpdate();
            Items.Clear();
            IList list = dataSource as IList ?? (dataSource as IListSource)?.GetList();
            if (list == null && dataSource is IEnumerable enumerable && !(dataSource is string))
            {
                list = new ArrayList();
                foreach (object o in enumerable) list.Add(o);
            }
            if (list != null)
            {
                PropertyDescriptorCollection properties = ListBindingHelper.GetListItemProperties(list);
                foreach (object row in list)
                {
                    object value = Member(properties, row, ValueMember, 0);
                    object text = Member(properties, row, DisplayMember, properties.Count > 1 ? 1 : 0);
                    Items.Add(value, text == null ? "" : text.ToString());
                }
            }
            EndUpdate();
        }

        private static object Member(PropertyDescriptorCollection properties, object row, string name, int fallback)
        {
            PropertyDescriptor property = string.IsNullOrEmpty(name) ? null : properties.Find(name, true);
            if (property == null && properties.Count > fallback && !(row is string) && !row.GetType().IsPrimitive)
                property = properties[fallback];
            return property == null ? row : property.GetValue(row);
        }

        public DropDownStyle DropDownStyle
        {
            get { return dropDownStyle; }
            set { dropDownStyle = value; Box.DropDownStyle = value == DropDownStyle.DropDownList ? ComboBoxStyle.DropDownList : ComboBoxStyle.DropDown; }
        }

        public AutoCompleteMode AutoCompleteMode
        {
            get { return autoCompleteMode; }
            set
            {
                autoCompleteMode = value;
                Box.AutoCompleteSource = AutoCompleteSource.ListItems;
                switch (value)
                {
                    case AutoCompleteMode.Append: Box.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Append; break;
                    case AutoCompleteMode.Suggest: Box.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest; break;
                    case AutoCompleteMode.SuggestAppend: Box.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend; break;
                    default: Box.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.None; break;
                }
            }
        }

        /// <summary>
        /// Read-only here disables the inner ComboBox, so it greys out and takes no focus; the
        /// suite's read-only editor stays enabled and only blocks changes.
        /// </summary>
        public bool ReadOnly { get { return !Box.Enabled; } set { Box.Enabled = !value; } }
        public int MaxDropDownItems { get { return Box.MaxDropDownItems; } set { Box.MaxDropDownItems = value; } }
        public bool IsDroppedDown { get { return Box.DroppedDown; } }
        /// <summary>
        /// Only stored: an empty combo shows no null text in this stub, unlike the suite, and
        /// HasMRUList and ButtonStyle have no effect either.
        /// </summary>
        public string NullText { get; set; }
        public bool HasMRUList { get; set; }
        public ButtonDisplayStyle ButtonStyle { get; set; }
    }

    /// <summary>A check editor: a CheckBox.</summary>
    public class UltraCheckEditor : UltraEditorBase
    {
        public UltraCheckEditor() : base(new CheckBox())
        {
            Box.CheckedChanged += (s, e) => { CheckedChanged?.Invoke(this, EventArgs.Empty); RaiseValueChanged(); };
        }

        private CheckBox Box { get { return (CheckBox)Inner; } }

        public event EventHandler CheckedChanged;

        public bool Checked { get { return Box.Checked; } set { Box.Checked = value; } }
        public CheckState CheckState { get { return Box.CheckState; } set { Box.CheckState = value; } }
        public bool ThreeState { get { return Box.ThreeState; } set { Box.ThreeState = value; } }
        public object Value { get { return Box.ThreeState && Box.CheckState == CheckState.Indeterminate ? null : (object)Box.Checked; } set { if (value == null || value is DBNull) Box.CheckState = CheckState.Indeterminate; else Box.Checked = Convert.ToBoolean(value); } }
    }

    /// <summary>An option set: one RadioButton per item, the checked one's value is the Value.</summary>
    public class UltraOptionSet : UltraEditorBase
    {
        private readonly FlowLayoutPanel panel;
        private int checkedIndex = -1;

        public UltraOptionSet() : base(new FlowLayoutPanel { FlowDirection = FlowDirection.TopDown, WrapContents = false, AutoScroll = true })
        {
            panel = (FlowLayoutPanel)Inner;
            Items.Changed += (s, e) => SyncItems();
        }

        public ValueListItemsCollection Items { get; } = new ValueListItemsCollection();
        public Point ItemOrigin { get { return new Point(panel.Padding.Left, panel.Padding.Top); } set { panel.Padding = new Padding(value.X, value.Y, 0, 0); } }
        /// <summary>
        /// Read only when the radio buttons are rebuilt on an Items change, so a value set after
        /// the items are added waits for the next change; the suite applies it at once.
        /// </summary>
        public int ItemSpacingVertical { get; set; }

        private void SyncItems()
        {
            panel.Controls.Clear();
            for (int i = 0; i < Items.Count; i++)
            {
                int index = i;
                var radio = new RadioButton { Text = Items[i].DisplayText, AutoSize = true, Margin = new Padding(3, 0, 3, ItemSpacingVertical), Checked = i == checkedIndex };
                radio.CheckedChanged += (s, e) => { if (radio.Checked) { checkedIndex = index; RaiseValueChanged(); } };
                panel.Controls.Add(radio);
            }
            if (checkedIndex >= Items.Count) checkedIndex = -1;
        }

        public int CheckedIndex
        {
            get { return checkedIndex; }
            set
            {
                checkedIndex = value;
                for (int i = 0; i < panel.Controls.Count; i++) ((RadioButton)panel.Controls[i]).Checked = i == value;
                RaiseValueChanged();
            }
        }

        public ValueListItem CheckedItem { get { return checkedIndex >= 0 && checkedIndex < Items.Count ? Items[checkedIndex] : null; } set { CheckedIndex = Items.IndexOf(value); } }

        public object Value
        {
            get { return CheckedItem?.DataValue; }
            set
            {
                for (int i = 0; i < Items.Count; i++)
                    if (Equals(Items[i].DataValue, value) || (value != null && Items[i].DataValue != null && Items[i].DataValue.ToString() == value.ToString())) { CheckedIndex = i; return; }
                CheckedIndex = -1;
            }
        }
    }

    /// <summary>A picture box: a PictureBox showing its Image, zoomed to fit.</summary>
    public class UltraPictureBox : UltraEditorBase
    {
        public UltraPictureBox() : base(new PictureBox { SizeMode = PictureBoxSizeMode.Zoom }) { }

        private PictureBox Box { get { return (PictureBox)Inner; } }

        public object Image { get { return Box.Image; } set { Box.Image = value as Image; } }
        /// <summary>The space around the image (a Size, as the suite has it).</summary>
        public new Size Padding { get { return new Size(Inner.Padding.Left, Inner.Padding.Top); } set { Inner.Padding = new Padding(value.Width, value.Height, value.Width, value.Height); } }
        /// <summary>
        /// These two colours are only stored; the suite uses them when painting the picture.
        /// </summary>
        public Color BorderShadowColor { get; set; }
        public Color ImageTransparentColor { get; set; }
    }

    /// <summary>Settings of an editor owner: data type, input mask, range and value list.</summary>
    public class DefaultEditorOwnerSettings
    {
        /// <summary>
        /// Nothing in this stub enforces MaskInput, MinValue, MaxValue or Format, which the suite's
        /// editors use to restrict and format input.
        /// </summary>
        public Type DataType { get; set; } = typeof(string);
        public string MaskInput { get; set; }
        public object MinValue { get; set; }
        public object MaxValue { get; set; }
        public ValueList ValueList { get; set; }
        public string Format { get; set; }
    }

    /// <summary>The owner of an embeddable editor, holding its settings.</summary>
    public class DefaultEditorOwner
    {
        public DefaultEditorOwner() : this(new DefaultEditorOwnerSettings()) { }
        public DefaultEditorOwner(DefaultEditorOwnerSettings settings) { Settings = settings; }
        public DefaultEditorOwnerSettings Settings { get; }
    }
}
