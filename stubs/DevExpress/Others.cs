// Stand-in for DevExpress (DevExpress.XtraBars, .LookAndFeel, .XtraSplashScreen): the form
// assistant and the skin setting only keep their values; the overlay is a real window over the
// control while the caller works.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace DevExpress.XtraBars
{
    public class FormAssistant : Component { }
}

namespace DevExpress.LookAndFeel
{
    public class UserLookAndFeel
    {
        /// <summary>
        /// The skin name is only stored in this stub, while in DevExpress, setting it on the
        /// default look and feel reskins the DevExpress controls that use it.
        /// </summary>
        public string SkinName { get; set; } = string.Empty;
    }

    public class DefaultLookAndFeel : Component
    {
        public DefaultLookAndFeel(IContainer container) { container?.Add(this); }
        public UserLookAndFeel LookAndFeel { get; } = new UserLookAndFeel();
    }
}

namespace DevExpress.XtraSplashScreen
{
    public interface IOverlaySplashScreenHandle : IDisposable
    {
        void Close();
    }

    public static class SplashScreenManager
    {
        /// <summary>
        /// Covers the control with a borderless window showing its dimmed picture and a wait
        /// mark, until the handle is closed. A control that is not shown gets no window.
        /// </summary>
        public static IOverlaySplashScreenHandle ShowOverlayForm(Control owner) => new OverlayHandle(owner);

        public static void CloseOverlayForm(IOverlaySplashScreenHandle handle) => handle?.Close();

        private sealed class OverlayHandle : IOverlaySplashScreenHandle
        {
            private OverlayWindow window;

            public OverlayHandle(Control owner)
            {
                if (owner == null || !owner.IsHandleCreated || !owner.Visible) return;
                window = new OverlayWindow(owner);
                window.Show(owner.TopLevelControl as Form);
                window.Refresh();
            }

            public void Close()
            {
                if (window == null) return;
                window.Close();
                window.Dispose();
                window = null;
            }

            public void Dispose() => Close();
        }

        private sealed class OverlayWindow : Form
        {
            public OverlayWindow(Control owner)
            {
                FormBorderStyle = FormBorderStyle.None;
                ShowInTaskbar = false;
                StartPosition = FormStartPosition.Manual;
                Bounds = owner.RectangleToScreen(owner.ClientRectangle);
                BackColor = Color.DimGray;
                DoubleBuffered = true;
                try
                {
                    var picture = new Bitmap(Math.Max(Width, 1), Math.Max(Height, 1));
                    using (var g = Graphics.FromImage(picture))
                    using (var dim = new SolidBrush(Color.FromArgb(128, Color.White)))
                    {
                        g.CopyFromScreen(Location, Point.Empty, picture.Size);
                        g.FillRectangle(dim, new Rectangle(Point.Empty, picture.Size));
                    }
                    BackgroundImage = picture;
                }
                catch (Exception) { BackgroundImage = null; }
            }

            protected override void OnPaint(PaintEventArgs e)
            {
                base.OnPaint(e);
                var size = Math.Min(48, Math.Min(ClientSize.Width, ClientSize.Height) - 4);
                if (size <= 0) return;
                var mark = new Rectangle((ClientSize.Width - size) / 2, (ClientSize.Height - size) / 2, size, size);
                // This stub draws a still arc once as the wait mark, where DevExpress shows an
                // animated wait indicator on the overlay.
                using (var pen = new Pen(SystemColors.Highlight, 5))
                    e.Graphics.DrawArc(pen, mark, -90, 270);
            }

            protected override void Dispose(bool disposing)
            {
                if (disposing) BackgroundImage?.Dispose();
                base.Dispose(disposing);
            }
        }
    }
}
