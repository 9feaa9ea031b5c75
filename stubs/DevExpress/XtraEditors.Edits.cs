// Stand-in for DevExpress (DevExpress.XtraEditors editors): text, memo, button, spin, time span,
// date, image combo, check and toggle editors, each handing its work on to the nearest WinForms
// control (TextBox, DateTimePicker, ComboBox, CheckBox). EditValue is the value of the editor;
// EditValueChanged lets WinForms data binding follow it.
using System;
using System.ComponentModel;
using System.Globalization;
using System.Linq;
using System.Windows.Forms;
using DevExpress.XtraEditors.Controls;
using DevExpress.XtraEditors.Repository;

namespace DevExpress.XtraEditors
{
    /// <summary>A TextBox in a frame, with EditValue, Properties and a style controller.</summary>
    public class TextEdit : UserControl, ISupportInitialize
    {
        protected readonly TextBox TextBox = new TextBox { Dock = DockStyle.Fill };
        private RepositoryItem properties;
        private object editValue;
        private bool settingText;

        public TextEdit()
        {
            Controls.Add(TextBox);
            Size = new System.Drawing.Size(100, 20);
            TextBox.TextChanged += (s, e) =>
            {
                if (!settingText) SetEditValue(ParseText(TextBox.Text), false);
                OnTextChanged(e);
            };
        }

        public event EventHandler EditValueChanged;

        public RepositoryItemTextEdit Properties => (RepositoryItemTextEdit)GetProperties();
        public IStyleController StyleController { get; set; }

        [Bindable(true)]
        public virtual object EditValue
        {
            get => editValue;
            set => SetEditValue(value, true);
        }

        public override string Text
        {
            get => TextBox.Text;
            set => TextBox.Text = value;
        }

        public void SelectAll() => TextBox.SelectAll();

        protected RepositoryItem GetProperties()
        {
            if (properties == null)
            {
                properties = CreateProperties();
                properties.Changed += (s, e) => ApplyProperties();
            }
            return properties;
        }

        protected virtual RepositoryItem CreateProperties() => new RepositoryItemTextEdit();

        protected virtual void ApplyProperties()
        {
            TextBox.ReadOnly = Properties.ReadOnly;
            TextBox.UseSystemPasswordChar = Properties.UseSystemPasswordChar;
        }

        /// <summary>The value that typed text stands for; plain text editors keep the text.</summary>
        protected virtual object ParseText(string text) => text;

        protected virtual string FormatValue(object value) =>
            value == null || value is DBNull ? string.Empty : Properties.DisplayFormat.Format(value);

        private void SetEditValue(object value, bool showText)
        {
            if (value is DBNull) value = null; // Mono's binding hands a null field in as DBNull
            var changed = !Equals(editValue, value);
            editValue = value;
            if (showText)
            {
                settingText = true;
                try { TextBox.Text = FormatValue(value); }
                finally { settingText = false; }
            }
            if (changed) EditValueChanged?.Invoke(this, EventArgs.Empty);
        }

        void ISupportInitialize.BeginInit() { }
        void ISupportInitialize.EndInit() { }
    }

    public class MemoEdit : TextEdit
    {
        public MemoEdit()
        {
            TextBox.Multiline = true;
            TextBox.AcceptsReturn = true;
            TextBox.ScrollBars = ScrollBars.Vertical;
        }

        public new RepositoryItemMemoEdit Properties => (RepositoryItemMemoEdit)GetProperties();
        protected override RepositoryItem CreateProperties() => new RepositoryItemMemoEdit();
    }

    /// <summary>A text editor with a row of buttons at its right; a click raises ButtonClick.</summary>
    public class ButtonEdit : TextEdit
    {
        private readonly FlowLayoutPanel buttonPanel = new FlowLayoutPanel
        {
            Dock = DockStyle.Right, AutoSize = true, AutoSizeMode = AutoSizeMode.GrowAndShrink,
            WrapContents = false, Margin = Padding.Empty, Padding = Padding.Empty
        };

        public ButtonEdit()
        {
            Controls.Add(buttonPanel);
            buttonPanel.SendToBack();
        }

        public event ButtonPressedEventHandler ButtonClick;

        public new RepositoryItemButtonEdit Properties => (RepositoryItemButtonEdit)GetProperties();
        protected override RepositoryItem CreateProperties() => new RepositoryItemButtonEdit();

        protected override void ApplyProperties()
        {
            base.ApplyProperties();
            TextBox.ReadOnly = Properties.ReadOnly || Properties.TextEditStyle != TextEditStyles.Standard;
            TextBox.Visible = Properties.TextEditStyle != TextEditStyles.HideTextEditor;
            // Buttons are kept and only shown or hidden, so a click handler may change them.
            buttonPanel.SuspendLayout();
            foreach (var stale in buttonPanel.Controls.Cast<Control>().Where(c => !Properties.Buttons.Contains((EditorButton)c.Tag)).ToList())
                stale.Dispose();
            for (var i = 0; i < Properties.Buttons.Count; i++)
            {
                var editorButton = Properties.Buttons[i];
                var button = buttonPanel.Controls.Cast<Control>().FirstOrDefault(c => c.Tag == editorButton);
                if (button == null)
                {
                    button = new Button
                    {
                        Text = ButtonText(editorButton), Tag = editorButton,
                        Width = editorButton.Width > 0 ? editorButton.Width : 22,
                        Height = Math.Max(TextBox.Height, 20), Margin = Padding.Empty, TabStop = false
                    };
                    button.Click += (s, e) => OnButtonClick(editorButton);
                    buttonPanel.Controls.Add(button);
                }
                buttonPanel.Controls.SetChildIndex(button, i);
                button.Visible = editorButton.Visible;
                button.Enabled = editorButton.Enabled;
            }
            buttonPanel.ResumeLayout();
        }

        private static string ButtonText(EditorButton b)
        {
            if (!string.IsNullOrEmpty(b.Caption)) return b.Caption;
            switch (b.Kind)
            {
                case ButtonPredefines.Combo: case ButtonPredefines.DropDown: case ButtonPredefines.Down: case ButtonPredefines.SpinDown: return "▾";
                case ButtonPredefines.Up: case ButtonPredefines.SpinUp: return "▴";
                case ButtonPredefines.Close: case ButtonPredefines.Delete: case ButtonPredefines.Clear: return "×";
                case ButtonPredefines.OK: return "✓";
                case ButtonPredefines.Plus: return "+";
                case ButtonPredefines.Minus: return "-";
                case ButtonPredefines.Glyph: return "*";
                default: return "…";
            }
        }

        protected virtual void OnButtonClick(EditorButton button) =>
            ButtonClick?.Invoke(this, new ButtonPressedEventArgs(button));
    }

    /// <summary>A number editor: EditValue is a decimal (null when empty); Up/Down and the spin buttons step by one.</summary>
    public class SpinEdit : ButtonEdit
    {
        public SpinEdit()
        {
            TextBox.KeyDown += (s, e) =>
            {
                if (e.KeyCode == Keys.Up) { Spin(1); e.Handled = true; }
                else if (e.KeyCode == Keys.Down) { Spin(-1); e.Handled = true; }
            };
        }

        public new RepositoryItemSpinEdit Properties => (RepositoryItemSpinEdit)GetProperties();
        protected override RepositoryItem CreateProperties() => new RepositoryItemSpinEdit();

        protected override object ParseText(string text) =>
            decimal.TryParse(text, NumberStyles.Number, CultureInfo.CurrentCulture, out var d) ? (object)d : null;

        protected override void OnButtonClick(EditorButton button)
        {
            if (button.Kind == ButtonPredefines.Combo || button.Kind == ButtonPredefines.SpinUp) Spin(1);
            else if (button.Kind == ButtonPredefines.SpinDown) Spin(-1);
            else base.OnButtonClick(button);
        }

        private void Spin(decimal step) => EditValue = (EditValue is decimal d ? d : 0m) + step;
    }

    /// <summary>A duration editor: EditValue is a TimeSpan (null when empty), shown as hours:minutes[:seconds].</summary>
    public class TimeSpanEdit : ButtonEdit
    {
        public new RepositoryItemTimeSpanEdit Properties => (RepositoryItemTimeSpanEdit)GetProperties();
        protected override RepositoryItem CreateProperties() => new RepositoryItemTimeSpanEdit();

        public TimeSpan TimeSpan
        {
            get => EditValue is TimeSpan t ? t : TimeSpan.Zero;
            set => EditValue = value;
        }

        protected override object ParseText(string text)
        {
            text = text.Trim();
            if (text.Length == 0) return null;
            if (text.All(char.IsDigit) && text.Length <= 4)
            {
                // "930" and "0930" stand for 09:30, "9" for 09:00.
                var n = int.Parse(text, CultureInfo.InvariantCulture);
                return text.Length <= 2 ? new TimeSpan(n, 0, 0) : new TimeSpan(n / 100, n % 100, 0);
            }
            return TimeSpan.TryParse(text, CultureInfo.CurrentCulture, out var t) ? (object)t : null;
        }

        protected override string FormatValue(object value)
        {
            if (!(value is TimeSpan t)) return base.FormatValue(value);
            var days = Properties.AllowEditDays ? t.Days : 0;
            var hours = Properties.AllowEditDays ? t.Hours : (int)t.TotalHours;
            var text = string.Format(CultureInfo.InvariantCulture, "{0:00}:{1:00}", hours, t.Minutes);
            if (Properties.AllowEditSeconds) text += string.Format(CultureInfo.InvariantCulture, ":{0:00}", t.Seconds);
            return days != 0 ? days.ToString(CultureInfo.InvariantCulture) + "." + text : text;
        }
    }

    /// <summary>A date editor on the WinForms date picker; an empty EditValue (null) shows a blank field.</summary>
    public class DateEdit : DateTimePicker, ISupportInitialize
    {
        private RepositoryItemDateEdit properties;
        private bool isNull;
        private bool setting;

        public DateEdit()
        {
            Format = DateTimePickerFormat.Short;
            Value = System.DateTime.Today;
            // Mono's picker reports only a day that differs from its value; an empty editor takes any picked day.
            var calendar = typeof(DateTimePicker).GetField("month_calendar", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance)?.GetValue(this) as MonthCalendar;
            if (calendar != null) calendar.DateSelected += (s, e) => { if (isNull) Take(); };
        }

        public event EventHandler EditValueChanged;

        public RepositoryItemDateEdit Properties => properties ?? (properties = new RepositoryItemDateEdit());
        public IStyleController StyleController { get; set; }

        /// <summary>The date, or null when the editor is empty (also when DateTime is set to the null date, DateTime.MinValue).</summary>
        [Bindable(true)]
        public object EditValue
        {
            get => isNull ? null : (object)Value;
            set
            {
                var old = EditValue;
                setting = true;
                try
                {
                    isNull = value == null || value is DBNull || (value is DateTime d && d == DateTime.MinValue);
                    Value = isNull ? System.DateTime.Today : Convert.ToDateTime(value, CultureInfo.CurrentCulture);
                    ShowEmpty(isNull && !Focused);
                }
                finally { setting = false; }
                if (!Equals(old, EditValue)) EditValueChanged?.Invoke(this, EventArgs.Empty);
            }
        }

        public DateTime DateTime
        {
            get => isNull ? DateTime.MinValue : Value;
            set => EditValue = value;
        }

        private void ShowEmpty(bool empty)
        {
            Format = empty ? DateTimePickerFormat.Custom : DateTimePickerFormat.Short;
            CustomFormat = empty ? " " : null;
        }

        /// <summary>The shown date becomes the value.</summary>
        private void Take()
        {
            isNull = false;
            ShowEmpty(false);
            EditValueChanged?.Invoke(this, EventArgs.Empty);
        }

        /// <summary>An empty editor shows today's date while it has the focus, for typing over; it stays empty until a day is typed or picked.</summary>
        protected override void OnEnter(EventArgs e) { if (isNull) ShowEmpty(false); base.OnEnter(e); }
        protected override void OnLeave(EventArgs e) { if (isNull) ShowEmpty(true); base.OnLeave(e); }

        protected override void OnKeyPress(KeyPressEventArgs e)
        {
            if (isNull && char.IsDigit(e.KeyChar)) Take();
            base.OnKeyPress(e);
        }

        protected override void OnValueChanged(EventArgs eventargs)
        {
            base.OnValueChanged(eventargs);
            if (setting) return;
            if (isNull) Take(); else EditValueChanged?.Invoke(this, EventArgs.Empty);
        }

        void ISupportInitialize.BeginInit() { }
        void ISupportInitialize.EndInit() { }
    }

    /// <summary>
    /// A combo on the WinForms ComboBox whose items pair a text with a value. EditValue is the value
    /// of the chosen item; a value without an item is kept and shows no item.
    /// </summary>
    public class ImageComboBoxEdit : ComboBox, ISupportInitialize
    {
        private RepositoryItemImageComboBox properties;
        private object editValue;
        private bool syncing, droppingDown;

        public event EventHandler EditValueChanged;

        public RepositoryItemImageComboBox Properties
        {
            get
            {
                if (properties == null)
                {
                    properties = new RepositoryItemImageComboBox();
                    properties.Changed += (s, e) => SyncItems();
                }
                return properties;
            }
        }

        public IStyleController StyleController { get; set; }

        [Bindable(true)]
        public object EditValue
        {
            get => editValue;
            set
            {
                if (value is DBNull) value = null; // Mono's binding hands a null field in as DBNull
                var changed = !Equals(editValue, value);
                editValue = value;
                SelectEditValue();
                if (changed) EditValueChanged?.Invoke(this, EventArgs.Empty);
            }
        }

        public void ShowPopup()
        {
            if (IsHandleCreated && Visible) DroppedDown = true;
        }

        protected override void OnDropDown(EventArgs e)
        {
            // ShowPopup in a DropDown handler shows the list afresh without raising DropDown again
            // (Mono's did, so a handler that filled no items called itself without end).
            if (droppingDown) return;
            droppingDown = true;
            try { base.OnDropDown(e); }
            finally { droppingDown = false; }
        }

        // Mono's combo raises SelectedValueChanged before SelectedIndexChanged: EditValue holds the
        // chosen item's value for the handlers of either.
        protected override void OnSelectedValueChanged(EventArgs e)
        {
            TakeSelectedValue();
            base.OnSelectedValueChanged(e);
        }

        protected override void OnSelectedIndexChanged(EventArgs e)
        {
            TakeSelectedValue();
            base.OnSelectedIndexChanged(e);
        }

        private void TakeSelectedValue()
        {
            if (!syncing && SelectedItem is ImageComboBoxItem item && !Equals(editValue, item.Value))
            {
                editValue = item.Value;
                EditValueChanged?.Invoke(this, EventArgs.Empty);
            }
        }

        protected override void OnSizeChanged(EventArgs e)
        {
            base.OnSizeChanged(e);
            // Mono's combo keeps the text scrolled as it was at the old width: show it from its start.
            if (DropDownStyle != ComboBoxStyle.DropDownList) Select(0, 0);
        }

        private void SyncItems()
        {
            DropDownStyle = Properties.TextEditStyle == TextEditStyles.Standard ? ComboBoxStyle.DropDown : ComboBoxStyle.DropDownList;
            Enabled = !Properties.ReadOnly;
            syncing = true;
            try
            {
                BeginUpdate();
                Items.Clear();
                foreach (var item in Properties.Items) Items.Add(item);
                EndUpdate();
            }
            finally { syncing = false; }
            SelectEditValue();
        }

        private void SelectEditValue()
        {
            var index = -1;
            for (var i = 0; i < Properties.Items.Count; i++)
                if (Equals(Properties.Items[i].Value, editValue)) { index = i; break; }
            syncing = true;
            try
            {
                if (SelectedIndex != index) SelectedIndex = index;
                if (index < 0) Text = string.Empty; // Mono's combo kept the last item's text
            }
            finally { syncing = false; }
        }

        void ISupportInitialize.BeginInit() { }
        void ISupportInitialize.EndInit() { }
    }

    public class CheckEdit : CheckBox, ISupportInitialize
    {
        private RepositoryItemCheckEdit properties;

        public event EventHandler EditValueChanged;

        public RepositoryItemCheckEdit Properties
        {
            get
            {
                if (properties == null)
                {
                    properties = new RepositoryItemCheckEdit();
                    properties.Changed += (s, e) =>
                    {
                        if (properties.Caption.Length > 0) Text = properties.Caption;
                        AutoCheck = !properties.ReadOnly;
                    };
                }
                return properties;
            }
        }

        public IStyleController StyleController { get; set; }

        [Bindable(true)]
        public object EditValue
        {
            get => Checked;
            set => Checked = value != null && !(value is DBNull) && Convert.ToBoolean(value, CultureInfo.InvariantCulture);
        }

        protected override void OnCheckedChanged(EventArgs e)
        {
            base.OnCheckedChanged(e);
            EditValueChanged?.Invoke(this, EventArgs.Empty);
        }

        void ISupportInitialize.BeginInit() { }
        void ISupportInitialize.EndInit() { }
    }

    /// <summary>An on/off switch on the WinForms CheckBox; EditValue is its state.</summary>
    public class ToggleSwitch : CheckEdit
    {
        public new RepositoryItemToggleSwitch Properties { get; } = new RepositoryItemToggleSwitch();
    }
}
