using Belrevex.HR.Core.Contracts;

using Microsoft.Win32;

using System;
using System.Windows.Forms;

namespace MessageDialogs
{
    /// <summary>
    /// Message box helpers that all end in an XtraMessageBox, so they follow the DevExpress skin.
    /// </summary>
    internal class MessageDialogs2
    {
        /// <summary>
        /// Caption used by every overload that takes no caption.
        /// </summary>
        static string DefaultCaption
        {
            
        get
        {
            return "Sanktionslisten";
        }

        }

        /// <summary>
        /// einfachen info dialog anzeigen
        /// </summary>
        /// <param name="v_messagetext">anzuzeigender text</param>
        public static void ShowInfo(string v_messagetext)
        {
            ShowInfo(v_messagetext, DefaultCaption);
        }

        /// <summary>
        /// einfachen info dialog anzeigen
        /// </summary>
        /// <param name="v_messagetext">anzuzeigender text</param>
        /// <param name="v_caption">dialog überschrift</param>
        public static void ShowInfo(string v_messagetext, string v_caption)
        {
            ShowMessageBox(v_messagetext, v_caption, MessageBoxButtons.OK, MessageBoxIcon.Information);
        }

        /// <summary>
        /// einfachen Warning dialog anzeigen
        /// </summary>
        /// <param name="v_messagetext">anzuzeigender text</param>
        public static void ShowWarning(string v_messagetext)
        {
            ShowWarning(v_messagetext, DefaultCaption);
        }

        /// <summary>
        /// einfachen Warning dialog anzeigen
        /// </summary>
        /// <param name="v_messagetext">anzuzeigender text</param>
        /// <param name="v_caption">dialog überschrift</param>
        public static void ShowWarning(string v_messagetext, string v_caption)
        {
            ShowMessageBox(v_messagetext, v_caption, MessageBoxButtons.OK, MessageBoxIcon.Warning);
        }

        /// <summary>
        /// einfachen Error dialog anzeigen
        /// </summary>
        /// <param name="v_messagetext">anzuzeigender text</param>
        public static void ShowError(string v_messagetext)
        {
            ShowError(v_messagetext, DefaultCaption);
        }

        /// <summary>
        /// einfachen Error dialog anzeigen
        /// </summary>
        /// <param name="v_messagetext">anzuzeigender text</param>
        /// <param name="v_caption">dialog überschrift</param>
        public static void ShowError(string v_messagetext, string v_caption)
        {
            ShowMessageBox(v_messagetext, v_caption, MessageBoxButtons.OK, MessageBoxIcon.Error);
        }

        /// <summary>
        /// einfachen Exception dialog anzeigen
        /// </summary>
        /// <param name="v_exc">anzuzeigende exception</param>
        public static void ShowException(Exception v_exc)
        {
            ShowException(v_exc, DefaultCaption);
        }

        /// <summary>
        /// einfachen Exception dialog anzeigen
        /// </summary>
        /// <param name="v_exc">anzuzeigende exception</param>
        /// <param name="v_caption">dialog überschrift</param>
        public static void ShowException(Exception v_exc, string v_caption)
        {
            // Only the exception message is shown, without type, stack trace or inner exceptions.
            ShowMessageBox(v_exc.Message, v_caption, MessageBoxButtons.OK, MessageBoxIcon.Error);
        }

        /// <summary>
        /// ja/nein question dialog
        /// </summary>
        /// <param name="v_messagetext">anzuzeigender text</param>
        /// <returns>true if yes</returns>
        public static bool ConfirmYesNo(string v_messagetext)
        {
            return ConfirmYesNo(v_messagetext, DefaultCaption);
        }

        /// <summary>
        /// ja/nein question dialog
        /// </summary>
        /// <param name="v_messagetext">anzuzeigender text</param>
        /// <param name="v_caption">dialog überschrift</param>
        /// <returns>true if yes</returns>
        public static bool ConfirmYesNo(string v_messagetext, string v_caption)
        {
            // Closing the box by any means other than Yes counts as false.
            return ShowMessageBox(v_messagetext, v_caption, MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes;
        }
        
        /// <summary>
        /// ja/nein warningbox
        /// </summary>
        /// <param name="v_messagetext">anzuzeigender text</param>
        /// <returns>true if yes</returns>
        public static bool ConfirmWarning(string v_messagetext)
        {
            return ConfirmWarning(v_messagetext, DefaultCaption);
        }

        /// <summary>
        /// ja/nein warningbox
        /// </summary>
        /// <param name="v_messagetext">anzuzeigender text</param>
        /// <param name="v_caption">dialog überschrift</param>
        /// <returns>true if yes</returns>
        public static bool ConfirmWarning(string v_messagetext, string v_caption)
        {
            return ShowMessageBox(v_messagetext, v_caption, MessageBoxButtons.YesNo, MessageBoxIcon.Warning) == DialogResult.Yes;
        }
        
        /// <summary>
        /// ok/cancel warning dialog
        /// </summary>
        /// <param name="v_messagetext">anzuzeigender text</param>
        /// <returns>true if ok</returns>
        public static bool ConfirmOkCancel(string v_messagetext)
        {
            return ConfirmOkCancel(v_messagetext, DefaultCaption);
        }

        /// <summary>
        /// ok/cancel warning dialog
        /// </summary>
        /// <param name="v_messagetext">anzuzeigender text</param>
        /// <param name="v_caption">dialog überschrift</param>
        /// <returns>true if ok</returns>
        public static bool ConfirmOkCancel(string v_messagetext, string v_caption)
        {
            // Uses a warning icon although it is a plain OK/Cancel confirmation; anything but OK
            // returns false.
            return ShowMessageBox(v_messagetext, v_caption, MessageBoxButtons.OKCancel, MessageBoxIcon.Warning) == DialogResult.OK;
        }

        /// <summary>
        /// yes/no/cancel question dialog anzeigen
        /// </summary>
        /// <param name="v_messagetext">anzuzeigender text</param>
        /// <returns>Dialogresult</returns>
        public static DialogResult AskYesNoCancel(string v_messagetext)
        {
            return AskYesNoCancel(v_messagetext, DefaultCaption);
        }

        /// <summary>
        /// yes/no/cancel question dialog anzeigen
        /// </summary>
        /// <param name="v_messagetext">anzuzeigender text</param>
        /// <param name="v_caption">dialog überschrift</param>
        /// <returns>Dialogresult</returns>
        public static DialogResult AskYesNoCancel(string v_messagetext, string v_caption)
        {
            // Returns the raw result so callers can tell Cancel apart from No.
            return ShowMessageBox(v_messagetext, v_caption, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question);
        }

        /// <summary>
        /// einfachen dialog anzeigen
        /// </summary>
        /// <param name="v_messagetext">anzuzeigender text</param>
        /// <returns>Dialogresult</returns>
        public static DialogResult ShowMessage(string v_messagetext)
        {
            return ShowMessage(v_messagetext, DefaultCaption);
        }

        /// <summary>
        /// einfachen dialog anzeigen
        /// </summary>
        /// <param name="v_messagetext">anzuzeigender text</param>
        /// <param name="v_caption">dialog überschrift</param>
        /// <returns>Dialogresult</returns>
        public static DialogResult ShowMessage(string v_messagetext, string v_caption)
        {
            return ShowMessage(v_messagetext, v_caption, MessageBoxButtons.OK);
        }

        /// <summary>
        /// einfachen dialog anzeigen
        /// </summary>
        /// <param name="v_messagetext">anzuzeigender text</param>
        /// <param name="v_caption">dialog überschrift</param>
        /// <param name="v_buttons">anzuzeigende buttons</param>
        /// <returns>Dialogresult</returns>
        public static DialogResult ShowMessage(string v_messagetext, string v_caption, MessageBoxButtons v_buttons)
        {
            // Shown without an icon.
            return ShowMessageBox(v_messagetext, v_caption, v_buttons, MessageBoxIcon.None);
        }

        /// <summary>
        /// einfachen dialog anzeigen
        /// </summary>
        /// <param name="v_messagetext">anzuzeigender text</param>
        /// <param name="v_caption">dialog überschrift</param>
        /// <param name="v_buttons">anzuzeigende buttons</param>
        /// <param name="v_icon">anzuzeigendes icon</param>
        /// <returns>Dialogresult</returns>
        public static DialogResult ShowMessageBox(string v_messagetext, string v_caption, MessageBoxButtons v_buttons, MessageBoxIcon v_icon)
        {
            // Single exit point for all helpers; swapping the box type here changes every dialog.
            return DevExpress.XtraEditors.XtraMessageBox.Show(v_messagetext, v_caption, v_buttons, v_icon);
        }
    }
}
