/*
 * Static front end for the DevExpress XtraMessageBox. Every overload funnels into the
 * four-argument Show, filling in the shared default title, an OK button or no icon wherever the
 * caller leaves them out. The Ask methods reduce the clicked button to a bool, except
 * AskYesNoCancel, which returns the raw result.
 */
using renralin.core.Contracts;
using System;
using System.Windows.Forms;
using DevExpress.XtraEditors;

namespace renralin.core
{
    public class MessageboxProvider
    {
        /// <summary>
        /// Process-wide default title used by every overload without a title argument; assigning it
        /// changes all later boxes.
        /// </summary>
        public static string TITEL { get; set; } = "app.box";

        public static void ShowInfo(string text)
        {
            ShowInfo(text, TITEL);
        }

        public static void ShowInfo(string text, string titel)
        {
            Show(text, titel, MessageBoxButtons.OK, MessageBoxIcon.Information);
        }

        public static void ShowWarning(string text)
        {
            ShowWarning(text, TITEL);
        }

        public static void ShowWarning(string text, string titel)
        {
            Show(text, titel, MessageBoxButtons.OK, MessageBoxIcon.Warning);
        }

        public static void ShowError(string text)
        {
            ShowError(text, TITEL);
        }

        public static void ShowError(string text, string titel)
        {
            Show(text, titel, MessageBoxButtons.OK, MessageBoxIcon.Error);
        }

        public static void ShowError(Exception ex) => ShowError(ex, TITEL);

        /// <summary>
        /// Shows only the exception's Message, not its type, stack trace or inner exceptions.
        /// </summary>
        public static void ShowError(Exception ex, string titel) => Show(ex.Message, titel, MessageBoxButtons.OK, MessageBoxIcon.Error);

        public static bool AskYesNo(string text)
        {
            return AskYesNo(text, TITEL);
        }

        /// <summary>
        /// True only for Yes; any other result counts as no.
        /// </summary>
        public static bool AskYesNo(string text, string titel)
        {
            return Show(text, titel, MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes;
        }

        public static bool AskYesNoWarning(string text)
        {
            return AskYesNoWarning(text, TITEL);
        }

        public static bool AskYesNoWarning(string text, string titel)
        {
            var feedback = Show(text, titel, MessageBoxButtons.YesNo, MessageBoxIcon.Warning);
            return feedback == DialogResult.Yes;
        }

        public static bool AskContinue(string text)
        {
            return AskContinue(text, TITEL);
        }

        /// <summary>
        /// OK/Cancel with a warning icon; true only on OK, so Cancel or closing the box means stop.
        /// </summary>
        public static bool AskContinue(string text, string titel)
        {
            return Show(text, titel, MessageBoxButtons.OKCancel, MessageBoxIcon.Warning) == DialogResult.OK;
        }

        public static DialogResult AskYesNoCancel(string text) => AskYesNoCancel(text, TITEL);

        /// <summary>
        /// Returns the raw result so callers can tell Cancel apart from No.
        /// </summary>
        public static DialogResult AskYesNoCancel(string text, string title) => Show(text, title, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question);

        public static DialogResult Show(string text)
        {
            return Show(text, TITEL);
        }

        public static DialogResult Show(string text, string titel)
        {
            return Show(text, titel, MessageBoxButtons.OK);
        }

        /// <summary>
        /// Falls back to no icon.
        /// </summary>
        public static DialogResult Show(string text, string titel, MessageBoxButtons buttons)
        {
            return Show(text, titel, buttons, MessageBoxIcon.None);
        }

        public static DialogResult Show(string text, string titel, MessageBoxButtons buttons, MessageBoxIcon icon)
        {
            return XtraMessageBox.Show(text, titel, buttons, icon);
        }
    }
}
