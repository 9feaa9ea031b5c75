// Stand-in for Infragistics.Win.Misc, UltraWinProgressBar, UltraWinSchedule and AppStyling
// (Infragistics WinForms suite): buttons and labels are WinForms Buttons and Labels, the progress
// bar a ProgressBar, the calendar combo a DateTimePicker; the styler only keeps its settings.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win.Misc
{
    internal static class AppearanceApplier
    {
        /// <summary>Shows an appearance's colours, image, bold font and alignment on a control.</summary>
        internal static void Apply(Control control, Appearance appearance, Action<ContentAlignment> setAlignment, Action<Image> setImage)
        {
            if (!appearance.BackColor.IsEmpty) control.BackColor = appearance.BackColor;
            if (!appearance.ForeColor.IsEmpty) control.ForeColor = appearance.ForeColor;
            if (appearance.IsBold && !control.Font.Bold) control.Font = new Font(control.Font, FontStyle.Bold);
            if (appearance.FontData.SizeInPoints > 0) control.Font = new Font(control.Font.FontFamily, appearance.FontData.SizeInPoints, control.Font.Style);
            if (appearance.Image is Image image) setImage?.Invoke(image);
            int row = appearance.TextVAlign == VAlign.Top ? 0 : appearance.TextVAlign == VAlign.Bottom ? 2 : 1;
            int column = appearance.TextHAlign == HAlign.Center ? 1 : appearance.TextHAlign == HAlign.Right ? 2 : 0;
            if (appearance.TextVAlign != VAlign.Default || appearance.TextHAlign != HAlign.Default)
                setAlignment?.Invoke((ContentAlignment)(1 << (row * 4 + column)));
        }
    }

    public enum UIElementButtonStyle { Default, Button, Button3D, Flat, Office2007RibbonButton, WindowsVistaButton }

    /// <summary>A button: a WinForms Button showing its appearance's image.</summary>
    public class UltraButton : Button
    {
        private Appearance appearance = new Appearance();

        public Appearance Appearance
        {
            get { return appearance; }
            set { appearance = value ?? new Appearance(); appearance.Changed += (s, e) => Apply(); Apply(); }
        }

        private void Apply()
        {
            AppearanceApplier.Apply(this, appearance, a => TextAlign = a, image => { Image = image; TextImageRelation = TextImageRelation.ImageBeforeText; });
        }

        /// <summary>
        /// ImageSize, ButtonStyle, ShowFocusRect and UseOsThemes are only kept here: unlike the
        /// Infragistics UltraButton, where they change how the button and its image are drawn, they
        /// have no effect on this Button.
        /// </summary>
        public Size ImageSize { get; set; } = new Size(16, 16);
        public UIElementButtonStyle ButtonStyle { get; set; }
        public bool ShowFocusRect { get; set; } = true;
        public bool UseAppStyling { get; set; } = true;
        public bool UseOsThemes { get; set; }
    }

    /// <summary>A label: a WinForms Label with its appearance's colours and alignment.</summary>
    public class UltraLabel : Label
    {
        private Appearance appearance = new Appearance();

        public Appearance Appearance
        {
            get { return appearance; }
            set { appearance = value ?? new Appearance(); appearance.Changed += (s, e) => Apply(); Apply(); }
        }

        private void Apply()
        {
            AppearanceApplier.Apply(this, appearance, a => TextAlign = a, image => { Image = image; ImageAlign = ContentAlignment.MiddleLeft; });
        }

        public Color BackColorInternal { get { return BackColor; } set { BackColor = value; } }
        /// <summary>
        /// BorderStyleOuter and WrapText are only kept. The Infragistics label draws its outer
        /// border and wraps its text by them; this Label does neither from them.
        /// </summary>
        public UIElementBorderStyle BorderStyleOuter { get; set; }
        public bool WrapText { get; set; } = true;
        public bool UseAppStyling { get; set; } = true;
    }
}

namespace Infragistics.Win.UltraWinProgressBar
{
    /// <summary>A progress bar: a WinForms ProgressBar.</summary>
    public class UltraProgressBar : ProgressBar
    {
        /// <summary>
        /// Appearance and FillAppearance are only kept and never applied to the ProgressBar, unlike
        /// Infragistics, where they colour the bar and its filled part.
        /// </summary>
        public Appearance Appearance { get; set; } = new Appearance();
        public Appearance FillAppearance { get; set; } = new Appearance();
        public bool UseAppStyling { get; set; } = true;
    }
}

namespace Infragistics.Win.UltraWinSchedule.CalendarCombo
{
    /// <summary>A button of a calendar combo's drop-down (today, none); kept.</summary>
    public class DateButton
    {
        public string Caption { get; set; }
        public string Key { get; set; }
        public object Type { get; set; }
    }

    public class DateButtonsCollection : List<DateButton> { }
}

namespace Infragistics.Win.UltraWinSchedule
{
    /// <summary>A date combo: a DateTimePicker whose check box stands for "no date" (Value Nothing).</summary>
    public class UltraCalendarCombo : UltraWinEditors.UltraEditorBase
    {
        public UltraCalendarCombo() : base(new DateTimePicker { Format = DateTimePickerFormat.Short, ShowCheckBox = true })
        {
            Picker.ValueChanged += (s, e) => RaiseValueChanged();
            Picker.CloseUp += (s, e) => CloseUp?.Invoke(this, EventArgs.Empty);
        }

        private DateTimePicker Picker { get { return (DateTimePicker)Inner; } }

        public event EventHandler CloseUp;

        /// <summary>
        /// DateButtons and NullDateLabel are only kept. The drop-down shows no such buttons, and an
        /// empty date shows the unchecked picker rather than the label's text, as Infragistics
        /// would show.
        /// </summary>
        public CalendarCombo.DateButtonsCollection DateButtons { get; } = new CalendarCombo.DateButtonsCollection();
        public string NullDateLabel { get; set; } = "";
        public string Format { get { return Picker.CustomFormat; } set { Picker.CustomFormat = value; Picker.Format = string.IsNullOrEmpty(value) ? DateTimePickerFormat.Short : DateTimePickerFormat.Custom; } }

        /// <summary>The chosen date, or Nothing when none is chosen.</summary>
        public object Value
        {
            get { return Picker.Checked ? (object)Picker.Value.Date : null; }
            set
            {
                if (value == null || value is DBNull || (value is string text && text.Trim() == "")) { Picker.Checked = false; return; }
                Picker.Value = Convert.ToDateTime(value);
                Picker.Checked = true;
            }
        }

        public DateTime DateTime { get { return Picker.Value; } set { Picker.Value = value; } }
    }
}

namespace Infragistics.Win.AppStyling.Runtime
{
    public class InboxControlStyleSettings
    {
        public InboxControlStyleSettings() { }
        public InboxControlStyleSettings(DefaultableBoolean enabled) { Enabled = enabled; }
        public DefaultableBoolean Enabled { get; set; }
    }

    /// <summary>Styles standard controls after an application style; here it only keeps the
    /// settings given to each control.</summary>
    public class InboxControlStyler : Component, ISupportInitialize
    {
        private readonly Dictionary<object, InboxControlStyleSettings> settings = new Dictionary<object, InboxControlStyleSettings>();

        public InboxControlStyler() { }
        public InboxControlStyler(IContainer container) { container?.Add(this); }

        public void SetStyleSettings(object control, InboxControlStyleSettings styleSettings) { settings[control] = styleSettings; }
        public InboxControlStyleSettings GetStyleSettings(object control)
        {
            InboxControlStyleSettings result;
            return settings.TryGetValue(control, out result) ? result : null;
        }

        public void BeginInit() { }
        public void EndInit() { }
    }
}
