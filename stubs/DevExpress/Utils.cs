// Stand-in for DevExpress (DevExpress.Utils and its sub-namespaces): the appearance, format, image
// and serializing types that the project's files use. Look-and-feel values are only kept.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Windows.Forms;

namespace DevExpress.Utils
{
    public enum DefaultBoolean { True, False, Default }
    public enum ToolTipAnchor { Default, Object, Cursor }
    public enum FormatType { None, Numeric, DateTime, Custom }
    public enum HorzAlignment { Default, Near, Center, Far }
    public enum VertAlignment { Default, Top, Center, Bottom }
    public enum WordWrap { Default, Wrap, NoWrap }
    public enum GroupStyle { Inherited, Light, Title, Card, Normal }

    public class KeyShortcut
    {
        public KeyShortcut(Keys key) { Key = key; }
        public Keys Key { get; }
    }

    public class SuperToolTip { }

    /// <summary>How a value is shown: a .NET format string of the given kind ("n2" and the like).</summary>
    public class FormatInfo
    {
        public string FormatString { get; set; } = string.Empty;
        public FormatType FormatType { get; set; }

        public string Format(object value)
        {
            if (value == null) return string.Empty;
            if (FormatType != FormatType.None && !string.IsNullOrEmpty(FormatString) && value is IFormattable f)
                return f.ToString(FormatString, CultureInfo.CurrentCulture);
            return Convert.ToString(value, CultureInfo.CurrentCulture);
        }
    }

    public class AppearanceOptions
    {
        public bool UseTextOptions { get; set; }
    }

    public class TextOptions
    {
        public HorzAlignment HAlignment { get; set; }
        public VertAlignment VAlignment { get; set; }
        public WordWrap WordWrap { get; set; }
    }

    public class AppearanceObject
    {
        public AppearanceOptions Options { get; } = new AppearanceOptions();
        public TextOptions TextOptions { get; } = new TextOptions();
    }

    public class SerializableAppearanceObject : AppearanceObject { }

    /// <summary>Image settings of buttons and labels; the SVG image is kept, not drawn.</summary>
    public class ImageOptions
    {
        public Svg.SvgImage SvgImage { get; set; }
        public Size SvgImageSize { get; set; }
        public DefaultBoolean AllowGlyphSkinning { get; set; } = DefaultBoolean.Default;
    }
}

namespace DevExpress.Utils.Svg
{
    /// <summary>
    /// An SVG document kept as its bytes; resources hand it in as a byte array (the converter
    /// below), code as a stream. It is not rendered.
    /// </summary>
    [Serializable]
    [TypeConverter(typeof(SvgImageConverter))]
    public class SvgImage
    {
        public SvgImage(Stream stream)
        {
            using (var ms = new MemoryStream()) { stream.CopyTo(ms); Data = ms.ToArray(); }
        }

        public byte[] Data { get; }
    }

    public class SvgImageConverter : TypeConverter
    {
        public override bool CanConvertFrom(ITypeDescriptorContext context, Type sourceType) =>
            sourceType == typeof(byte[]) || base.CanConvertFrom(context, sourceType);

        public override object ConvertFrom(ITypeDescriptorContext context, CultureInfo culture, object value) =>
            value is byte[] bytes ? new SvgImage(new MemoryStream(bytes)) : base.ConvertFrom(context, culture, value);
    }
}

namespace DevExpress.Utils.Serializing
{
    /// <summary>A control or view whose layout can be written to and read back from a stream.</summary>
    public interface ISupportXtraSerializer
    {
        void SaveLayoutToStream(Stream stream);
        void RestoreLayoutFromStream(Stream stream);
    }
}

namespace DevExpress.Utils.Drawing.Helpers
{
    public static class NativeMethods
    {
        /// <summary>
        /// Moves and sizes the window of a WinForms control by its handle, without Win32; false
        /// when the handle belongs to no control of this program.
        /// </summary>
        public static bool MoveWindow(IntPtr hWnd, int x, int y, int width, int height, bool repaint)
        {
            var control = Control.FromHandle(hWnd);
            if (control == null) return false;
            control.SetBounds(x, y, width, height);
            if (repaint) control.Invalidate();
            return true;
        }
    }
}
