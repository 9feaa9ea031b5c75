/*
 * Lets the user edit a SQL connection configuration and check it against the database. The
 * constructor makes the passed config object the binding source's data, so the bound port, server,
 * password and user editors write directly into it. The password field toggles masking through two
 * glyph buttons, and leaving the field masks it again. The verify button commits edits, tests the
 * connection, then checks the expected table and columns.
 */
namespace PriteBexConnectionSetup
{
    using Belrevex.HR.Core;
    using Belrevex.HR.Core.Models;
    using BELREVEX.Sanktionslisten.HR.Plugin.Models;
    using DevExpress.XtraEditors;
    using DevExpress.XtraEditors.Controls;
    using DevExpress.XtraSplashScreen;
    using System;
    using System.Data;
    using System.Linq;
    using System.Windows.Forms;

    internal partial class PriteBexConnectionControl : XtraUserControl
    {
        #region Private Member

        /// <summary>
        /// Caller-owned instance; edits are written into it, not into a copy.
        /// </summary>
        private SageHRSQLConfig _config;

        #endregion

        #region Konstruktor

        public PriteBexConnectionControl(SageHRSQLConfig config)
        {
            InitializeComponent();

            _config = config;
            // Replaces the design-time type source so the bindings act on the real config.
            bsDataSet.DataSource = _config;
        }
        #endregion

        #region Methoden

        private void cEditPassword_Leave(object sender, System.EventArgs e)
        {
            var btedit = sender as ButtonEdit;
            if (btedit == null)
                return;

            // Already masked, so the buttons are left as they are.
            if (btedit.Properties.UseSystemPasswordChar == true)
                return;

            // Buttons für Passwordmaske herausfiltern
            EditorButton btnVisiblePassword = btedit.Properties.Buttons.FirstOrDefault(btn => btn.Tag != null && btn.Tag.Equals("VISIBLE_PASSWORD"));
            EditorButton btnInvisiblePassword = btedit.Properties.Buttons.FirstOrDefault(btn => btn.Tag != null && btn.Tag.Equals("INVISIBLE_PASSWORD"));
            // Re-masks and shows the "reveal" button again, matching the state set by the
            // designer.
            btedit.Properties.UseSystemPasswordChar = true;
            btnVisiblePassword.Visible = true;
            btnInvisiblePassword.Visible = false;

        }

        private void cEditPassword_ButtonClick(object sender, ButtonPressedEventArgs buttonPressedEventArgs)
        {
            var btedit = sender as ButtonEdit;
            string command = buttonPressedEventArgs?.Button?.Tag?.ToString();

            if (btedit == null)
                return;

            if (string.IsNullOrWhiteSpace(command))
                return;

            // Masking is on only for the INVISIBLE_PASSWORD tag; any other non-blank tag unmasks
            // the field.
            btedit.Properties.UseSystemPasswordChar = command == "INVISIBLE_PASSWORD";

            var buttons = btedit.Properties.Buttons.ToList();
            buttons.ForEach(f => f.Visible = true);

            // With two buttons, hiding the clicked one leaves just the opposite toggle visible.
            buttonPressedEventArgs.Button.Visible = false;
        }

        private void cButtonVerify_Click(object sender, System.EventArgs e)
        {
            // Pushes the focused editor's pending value into _config before CreateDbFramework
            // reads it.
            bsDataSet.EndEdit();

            // The overlay is closed on every exit path before a message box appears.
            IOverlaySplashScreenHandle ovHandle = SplashScreenManager.ShowOverlayForm(ParentForm);

            DBFramework db = _config.CreateDbFramework();
            if (!DatabaseConnection.TestConnection(db, out Exception ex))
            {
                var content = ex.Message;
                // Splits the error message into one line per sentence, e.g. "Login failed. Server
                // not found." becomes "Login failed" and "Server not found" on separate lines.
                content = string.Join(Environment.NewLine, content.Split('.').Where(w => !string.IsNullOrWhiteSpace(w)).Select(s => s.Trim()));
                ovHandle.Close();

                XtraMessageBox.Show("Die Enrichment-Datenbank \"PriteBex\"kann nicht geöffnet werden:" + Environment.NewLine + Environment.NewLine + content, ParentForm.Text, MessageBoxButtons.OK, MessageBoxIcon.Error);
                return;
            }

            // Checks run in order and stop at the first missing table or column.
            if (!DatabaseConnection.TableExists(db, "pid.sanMethods") ||
                !DatabaseConnection.FieldExists(db, "pid.sanMethods", "BIRTHDATE") ||
                !DatabaseConnection.FieldExists(db, "pid.sanMethods", "SANLISTSVISIT") ||
                !DatabaseConnection.FieldExists(db, "pid.sanMethods", "SIDEDATA"))
            {
                ovHandle.Close();

                XtraMessageBox.Show("Die PriteBex-Datenbank ist nicht kompatibel. Nutzen Sie for der Verwendung", ParentForm.Text, MessageBoxButtons.OK, MessageBoxIcon.Error);
                return;
            }

            ovHandle.Close();
            XtraMessageBox.Show("Die ausgewählte \"PriteBex\"-Datenbank ist verfügbar und kompatibel.", ParentForm.Text, MessageBoxButtons.OK, MessageBoxIcon.Information);
        }
        #endregion
    }
}
