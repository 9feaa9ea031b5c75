/*
 * Shows the console's questions, errors and warnings as DevExpress message boxes. AskYesNo is true
 * only when the user picks Yes; the other two show a box with just an OK button.
 */
using System.Windows.Forms;
using DevExpress.XtraEditors;

namespace belrevex.extensions.devexpress
{
    /// <summary>Message boxes of the console, shown as DevExpress message boxes.</summary>
    public static class MessageboxProvider
    {
        public static bool AskYesNo(string text, string header) =>
            XtraMessageBox.Show(text, header, MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes;

        public static void ShowError(string text, string header) =>
            XtraMessageBox.Show(text, header, MessageBoxButtons.OK, MessageBoxIcon.Error);

        public static void ShowWarning(string text, string title) =>
            XtraMessageBox.Show(text, title, MessageBoxButtons.OK, MessageBoxIcon.Warning);
    }
}
