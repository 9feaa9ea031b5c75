/*
 * Edits one HR API connection row inside a DevExpress grid edit form. The constructor binds
 * editors to the row's fields by name. The database and mandator combos start out holding at most
 * the row's stored entry, and query the server through HRConnector only when their drop-down opens
 * while they hold one item or none. Changing the URL, user or password resets both lists, and
 * changing the database resets the mandator list, so the next drop-down fetches data that matches
 * the new inputs. Before the form validates, the selected display names are copied back into
 * CurrentRow. TestConnection checks the URL and asks the server for its time.
 */
using Belrevex.HR.Core;
using Belrevex.HR.Core.Models;
using Belrevex.HR.Core.Models.Company;
using Belrevex.HR.Core.Models.Configuration;
using DevExpress.XtraEditors;
using DevExpress.XtraEditors.Controls;
using DevExpress.XtraGrid.Views.Grid;
using DevExpress.XtraSplashScreen;
using MessageDialogs;
using System;
using System.Linq;
using System.Windows.Forms;

namespace BELREVEX.Sanktionslisten.HR.Plugin.Controls
{
    public partial class hRApiConnectionEditor : EditFormUserControl
    {
        /// <summary>
        /// InitializeComponent must run first because it creates the controls that the bindings
        /// reference. Each string is a field name on the edited row, and the base
        /// EditFormUserControl uses these names to move values between the grid row and the
        /// editors.
        /// </summary>
        public hRApiConnectionEditor()
        {
            InitializeComponent();

            SetBoundFieldName(this.checkEdit1, "Active");
            SetBoundFieldName(this.numberSpinEdit, "Index");
            SetBoundFieldName(this.buttonEdit2, "URL");
            SetBoundFieldName(this.textEdit1, "User");
            SetBoundFieldName(this.buttonEdit1, "PasswordResolved");
            SetBoundFieldName(this.databaseCombo, "DatabaseKey");
            SetBoundFieldName(this.imageComboBox2, "MandantId");

            // These bindings connect the "Add…" fields of the row to toggles and a text editor for
            // the row's "AFilter" field.
            SetBoundFieldName(this.toggle1, "AddVorsatzworte");
            SetBoundFieldName(this.toggle2, "AddVorname");
            SetBoundFieldName(this.toggle3, "AddNamenszusatz");
            SetBoundFieldName(this.toggle4, "AddNachname");
            SetBoundFieldName(this.toggleFullname, "AddFullname");
            SetBoundFieldName(this.toggleAVorname, "AddAVorname");
            SetBoundFieldName(this.toggle35, "AddANachname");
            SetBoundFieldName(this.toggle36, "AddAFullname");
            SetBoundFieldName(this.textEditAFilter, "AFilter");
        }

        /// <summary>
        /// Call this after CurrentRow is set. Both combo lists are rebuilt from CurrentRow, so a
        /// null row leaves them empty.
        /// </summary>
        public void OnLoadNew()
        {
            this.tabGroup.SelectedTabPageIndex = 0;
            LoadDatabases();
            LoadMandators();
        }

        /// <summary>
        /// A plain get/set on apiSettings. Setting it raises nothing and does not reload the
        /// combos; OnLoadNew does that.
        /// </summary>
        public HRApisettings CurrentRow
        {
            get { return this.apiSettings; }
            set { this.apiSettings = value; }
        }

        /// <summary>
        /// Returns the shown database name, not the key held in EditValue.
        /// </summary>
        public string CurrentDatabase
        {
            get { return this.databaseCombo.Text; }
        }

        /// <summary>
        /// Returns the shown mandator name, not the MandantId held in EditValue.
        /// </summary>
        public String CurrentMandator
        {
            get { return this.imageComboBox2.Text; }
        }

        /// <summary>
        /// Seeds the list only when both the key and the name are non-blank. Example: DatabaseKey
        /// "k1" with Database "Main" gives one item showing "Main" with value "k1". A seeded list
        /// of one item still lets OpenDropDownDatabases fetch, because that method fetches at a
        /// count of 1 or less.
        /// </summary>
        private void LoadDatabases()
        {
            databaseCombo.Properties.Items.Clear();

            if (this.CurrentRow != null
                && !string.IsNullOrWhiteSpace(this.CurrentRow.DatabaseKey)
                && !string.IsNullOrWhiteSpace(this.CurrentRow.Database))
            {
                this.databaseCombo.Properties.Items.Add(this.CurrentRow.Database, this.CurrentRow.DatabaseKey, -1);
                this.databaseCombo.EditValue = this.CurrentRow.DatabaseKey;
                this.databaseCombo.Text = this.CurrentRow.Database;
            }
        }

        private void OpenDropDownDatabases()
        {
            // Once a fetch has produced two or more items, later drop-downs reuse the cached list.
            // A fetch that returns zero or one database leaves the count at 1 or less, so the next
            // drop-down fetches again.
            if (databaseCombo.Properties.Items.Count <= 1)
            {
                // EditValue is saved before the items are cleared and restored after the refill,
                // so the selection survives when its key appears in the fetched list.
                var currentValue = this.databaseCombo.EditValue;
                databaseCombo.Properties.Items.Clear();
                var overlayHandle = SplashScreenManager.ShowOverlayForm(this);
                try
                {
                    // Only the URL is needed to list databases. A result with IsSuccess false
                    // leaves the list empty and shows no message.
                    using (var connector = new HRConnector(this.buttonEdit2.Text))
                    {
                        var databases = connector.GetDatabases();
                        if (databases.IsSuccess)
                        {
                            foreach (var database in databases.Data)
                            {
                                this.databaseCombo.Properties.Items.Add(database.Name, database.Key, -1);
                            }
                        }
                    } 
                }
                catch (Exception ex)
                {
                    // On an exception the overlay is closed before the error dialog appears. The
                    // finally block then calls Close on the same handle.
                    if (overlayHandle != null) { overlayHandle.Close(); }
                    MessageDialogs2.ShowException(ex);
                }
                finally
                {
                    if (overlayHandle != null) { overlayHandle.Close(); }
                } 
                this.databaseCombo.EditValue = currentValue;
                this.databaseCombo.ShowPopup();
            }
        }

        private void LoadMandators()
        {
            imageComboBox2.Properties.Items.Clear();

            // A MandantId of 0 or less, or a blank Mandant name, counts as no stored mandator and
            // leaves the list empty.
            if (this.CurrentRow != null
                && this.CurrentRow.MandantId > 0
                && !string.IsNullOrWhiteSpace(this.CurrentRow.Mandant))
            {
                this.imageComboBox2.Properties.Items.Add(this.CurrentRow.Mandant, this.CurrentRow.MandantId, -1);
                this.imageComboBox2.EditValue = this.CurrentRow.MandantId;
                this.imageComboBox2.Text = this.CurrentRow.Mandant;
            }
        }

        private void FetchMandators()
        {
            // Uses the same one-item-or-empty rule as OpenDropDownDatabases to decide whether to
            // query the server.
            if (imageComboBox2.Properties.Items.Count <= 1)
            {
                var currentValue = this.imageComboBox2.EditValue;
                imageComboBox2.Properties.Items.Clear();
                var overlayHandle = SplashScreenManager.ShowOverlayForm(this);
                try
                {
                    // The query needs the URL, the user, the password and the chosen database key.
                    // The key is null when no database is selected.
                    using (var hrClient = new HRConnector(this.buttonEdit2.Text, this.textEdit1.Text, this.buttonEdit1.Text, this.databaseCombo.EditValue?.ToString()))
                    {
                        var mandants = hrClient.GetMandators();

                        // Items are added only when the call succeeded and returned data
                        // (IsFilled). Otherwise the list stays empty and no message is shown.
                        if (mandants.IsSuccess && mandants.IsFilled)
                        {
                            foreach (Company mandant in mandants.Data)
                            {
                                this.imageComboBox2.Properties.Items.Add(mandant.Name, mandant.MdNr, -1);
                            }
                        }
                    } 
                }
                catch (Exception ex)
                {
                    if (overlayHandle != null) { overlayHandle.Close(); }
                    MessageDialogs2.ShowException(ex);
                }
                finally
                {
                    if (overlayHandle != null) { overlayHandle.Close(); }
                }

                this.imageComboBox2.EditValue = currentValue;
                this.imageComboBox2.ShowPopup();
            }
        }

        /// <summary>
        /// Puts a ButtonEdit back into masked state. It returns early when the sender is not a
        /// ButtonEdit or when the editor is already masked.
        /// </summary>
        private void MaskPassword(object sender, EventArgs e)
        {
            if (!(sender is ButtonEdit buttonEdit))
            {
                return;
            }

            if (buttonEdit.Properties.UseSystemPasswordChar)
            {
                return;
            }

            // The show and hide buttons are identified by their SVG icon height: 16 marks the show
            // button and 30 the hide button.
            var show = buttonEdit.Properties.Buttons.FirstOrDefault(b => b.IconOptions.SvgImageSize.Height == 16);
            var hide = buttonEdit.Properties.Buttons.FirstOrDefault(b => b.IconOptions.SvgImageSize.Height == 30);

            buttonEdit.Properties.UseSystemPasswordChar = true;
            show.Visible = true;
            hide.Visible = false;
        }

        /// <summary>
        /// Switches masking according to the pressed button's Tag. A Tag of "hide" masks the text,
        /// and any other non-blank Tag unmasks it. Every button is then made visible and the
        /// pressed one hidden, so only the opposite button remains. Example: pressing "hide" masks
        /// the text and leaves the other button showing. A blank or missing Tag changes nothing.
        /// </summary>
        private void OnPasswordButtonPressed(object sender, ButtonPressedEventArgs e)
        {
            var buttonEdit = sender as ButtonEdit;
            var buttonTag = e?.Button?.Tag?.ToString();

            if (buttonEdit == null)
            {
                return;
            }

            if (string.IsNullOrWhiteSpace(buttonTag))
            {
                return;
            }

            buttonEdit.Properties.UseSystemPasswordChar = buttonTag == "hide"; 
            buttonEdit.Properties.Buttons.ToList().ForEach(s => s.Visible = true);

            e.Button.Visible = false;

        }

        /// <summary>
        /// The keys reach the row through the bindings, but the display names are not bound, so
        /// they are copied from the combo text here. The handler never sets Cancel, so validation
        /// always continues.
        /// </summary>
        private void OnValidating(object sender, System.ComponentModel.CancelEventArgs e)
        {
            if (this.CurrentRow != null)
            {
                this.CurrentRow.Database = this.databaseCombo.Text;
                this.CurrentRow.Mandant = this.imageComboBox2.Text;
            }
        }

        /// <summary>
        /// When the URL differs from the stored one, both lists are cut back to the stored entry,
        /// so the next drop-down fetches for the new URL. Typing the stored URL back does not
        /// trigger a reset.
        /// </summary>
        private void OnUrlChanged(object sender, EventArgs e)
        {
            if (this.buttonEdit2.Text != this.CurrentRow?.URL)
            {
                LoadDatabases();
                LoadMandators();
            }
        }

        private void OnUserChanged(object sender, EventArgs e)
        {
            if (this.textEdit1.Text != this.CurrentRow?.User)
            {
                LoadDatabases();
                LoadMandators();
            }
        }

        private void OnPasswordChanged(object sender, EventArgs e)
        {
            if (this.buttonEdit1.Text != this.CurrentRow?.PasswordResolved)
            {
                LoadDatabases();
                LoadMandators();
            }
        }

        /// <summary>
        /// A cleared selection (null EditValue) or a key that differs from the stored one resets
        /// the mandator list, since mandators are fetched per database.
        /// </summary>
        private void OnDatabaseChanged(object sender, EventArgs e)
        {
            if (this.databaseCombo.EditValue == null || this.databaseCombo.EditValue.ToString() != this.CurrentRow?.DatabaseKey)
            {
                LoadMandators();
            }
        }

        private void OnDatabaseDropDown(object sender, EventArgs e)
        {
            this.OpenDropDownDatabases();
        }

        private void OnMandatorDropDown(object sender, EventArgs e)
        {
            this.FetchMandators();
        }

        /// <summary>
        /// The two URL checks throw, and the catch below shows their messages in an exception
        /// dialog. The call uses only the URL, without the user or password.
        /// </summary>
        private void TestConnection(object sender, ButtonPressedEventArgs e)
        {
            var showOverlay = SplashScreenManager.ShowOverlayForm(this);
            try
            {
                if (string.IsNullOrWhiteSpace(this.buttonEdit2.Text))
                {
                    throw new Exception("Bitte geben Sie eine Firmen URL an!");
                }
                if (!Uri.TryCreate(this.buttonEdit2.Text, UriKind.Absolute, out Uri firmenUrl))
                {
                    throw new Exception($"Die Angabe '{ this.buttonEdit2.Text }' repräsentiert keine gültige Firmen URL!");
                }

                var connector = new HRConnector(this.buttonEdit2.Text);
                var response = connector.GetApiTime();

                // On success the overlay is closed before the info dialog shows the returned API
                // time.
                if (response.IsSuccess)
                {
                    if (showOverlay != null) { showOverlay.Close(); }
                    MessageDialogs2.ShowInfo($"Verbindung erfolgreich: { response.Data.ToString() }");
                }
                else
                {
                    // A failed response is turned into an exception carrying StatusMessage, so the
                    // same dialog path reports it.
                    throw new Exception(response.StatusMessage);
                }
            }
            catch (Exception ex)
            {
                if (showOverlay != null) { showOverlay.Close(); }
                MessageDialogs2.ShowException(ex);
            }
            finally
            {
                if (showOverlay != null) { showOverlay.Close(); }
            }
        }

        /// <summary>
        /// Releases the designer component container, then lets the base class dispose the control
        /// and its children.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
    }
}
