/*
 * Drives the HR plugin end to end against the HR API at HRAPI_URL and a SQL Server database called
 * PriteBex. FreshDatabase drops and recreates that database for every test that needs it, and
 * tests that save HRPluginSettings delete its file in finally. The tests therefore rely on running
 * one at a time; the collection attribute keeps this class from running in parallel with any other
 * class in that collection. Window tests show forms, reach private controls and protected handlers
 * through reflection, and close modal message boxes with ClosingMessageBoxes so their texts can be
 * read.
 */
using Belrevex.HR.Core;
using Belrevex.HR.Core.Models;
using BELREVEX.Sanktionslisten.Core.Config;
using BELREVEX.Sanktionslisten.Core.Config.Reguvis;
using BELREVEX.Sanktionslisten.Core.Main.Inquiry;
using BELREVEX.Sanktionslisten.HR.Plugin;
using BELREVEX.Sanktionslisten.HR.Plugin.Controls;
using BELREVEX.Sanktionslisten.HR.Plugin.Models;
using BELREVEX.Sanktionslisten.HR.Plugin.Provider;
using BELREVEX.Sanktionslisten.HR.Plugin.Views;
using DevExpress.XtraEditors;
using LogBridge;
using PriteBexConnectionSetup;
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Xunit;

namespace tests.cs
{
    /// <summary>
    /// Part 009 against the HR API stand-in (HRAPI_URL) and the SQL Server stand-in, with the
    /// PriteBex database made afresh by each test.
    /// </summary>
    [Collection("PriteBex")]
    public class HrPluginTests
    {
        private static readonly string HrUrl = Environment.GetEnvironmentVariable("HRAPI_URL") ?? "http://127.0.0.1:18080/";
        /// <summary>
        /// Private instance members; used for every reflective access to fields, controls and
        /// protected handlers.
        /// </summary>
        private const BindingFlags Hidden = BindingFlags.NonPublic | BindingFlags.Instance;

        /// <summary>
        /// Server settings for PriteBex; FreshDatabase and the plugin settings both build their
        /// DBFramework from such a config.
        /// </summary>
        private static SageHRSQLConfig PriteBex() =>
            new SageHRSQLConfig { SageServerName = "127.0.0.1", SagePort = 14330, SageUser = "sa", SagePassword = "Stand1n!" };

        /// <summary>A new PriteBex database with the HR schema and the PriteBex table.</summary>
        private static DBFramework FreshDatabase()
        {
            var master = PriteBex().CreateDbFramework();
            master.Database = "master";
            // Dropping before creating gives each test an empty database, whatever an earlier test
            // left behind.
            master.ExecuteSQL("IF DB_ID(N'PriteBex') IS NOT NULL DROP DATABASE [PriteBex]");
            master.ExecuteSQL("CREATE DATABASE [PriteBex]");
            var db = PriteBex().CreateDbFramework();
            var bin = Path.GetDirectoryName(typeof(HrPluginTests).Assembly.Location);
            // The HR schema comes from Plugins/db beside the test assembly, and the script for the
            // pid.sanMethods table comes from the stubs folder one level up.
            db.ExecuteSQL(File.ReadAllText(Path.Combine(bin, "Plugins", "db", "hr.sql")));
            db.ExecuteSQL(File.ReadAllText(Path.Combine(bin, "..", "stubs", "PriteBex", "pid.sanMethods.sql")));
            return db;
        }

        private static HRApisettings Connection() =>
            new HRApisettings(HrUrl, "hrapi", "Geheim!42", "HR01", 1) { Active = true, Database = "Personal Test", Mandant = "Muster GmbH", AFilter = "Absage" };

        /// <summary>
        /// Returns raw ItemArray values, so assertions compare boxed column types: a smallint
        /// arrives as short and must be compared as (short).
        /// </summary>
        private static List<object[]> Rows(DBFramework db, string sql) =>
            db.GetQueryData(sql).Rows.Cast<System.Data.DataRow>().Select(r => r.ItemArray).ToList();

        /// <summary>Runs the action while closing every modal window (message boxes) it opens; gives their texts.</summary>
        private static List<string> ClosingMessageBoxes(Action action)
        {
            // The WinForms timer fires on this thread's message loop. A modal dialog opened by the
            // action runs its own loop, in which a tick closes it within 100 ms, so the action can
            // return. Texts come from the dialog's private msgbox_text field when it has one,
            // otherwise from its caption. An action that opens no dialog gives an empty list.
            var texts = new List<string>();
            using (var timer = new Timer { Interval = 100 })
            {
                timer.Tick += (s, e) =>
                {
                    // ToList copies the open forms first, since closing one changes
                    // Application.OpenForms during the loop.
                    foreach (var form in Application.OpenForms.Cast<Form>().Where(f => f.Modal).ToList())
                    {
                        texts.Add(form.GetType().GetField("msgbox_text", Hidden)?.GetValue(form) as string ?? form.Text);
                        form.Close();
                    }
                };
                timer.Start();
                action();
            }
            return texts;
        }

        /// <summary>
        /// A wrong field name makes GetField return null, which surfaces as a
        /// NullReferenceException.
        /// </summary>
        private static T Field<T>(object owner, string name) => (T)owner.GetType().GetField(name, Hidden).GetValue(owner);

        [Fact]
        public void BatchScreeningStoresRunsMatchesStatusesAndArchive()
        {
            var db = FreshDatabase();
            db.ExecuteSQL("DROP TABLE [HR_SANCTION_ARCHIVE]"); // made again by the plugin from its script
            var settings = new HRPluginSettings { PriteBex = PriteBex() };
            settings.Connections.Data.Add(Connection());
            // The settings are saved to HRPluginSettings.FilePath before the plugin is made, and
            // exactly one batch target is then expected from the one saved connection.
            settings.Save();
            var config = new MainConfig();
            config.Reguvis.LocalDataBasePath = SanctionListCoreTests.TempFolder();
            config.Reguvis.JournalBaseURL = "https://journal.example/search";
            config.Reguvis.ListTypes.Add(new SanctionListConfig { ListId = "EU", FileNamePrefix = "eu_" });
            Directory.CreateDirectory(Path.Combine(config.Reguvis.LocalDataBasePath, "EU"));
            // The list folder holds one EU file with two entries, ids 7 and 8; ListFile gives each
            // entry the source R-id.
            File.WriteAllText(Path.Combine(config.Reguvis.LocalDataBasePath, "EU", "eu_0001.xml"),
                "<list>" + SanctionListCoreTests.ListFile("7", "Max Mustermann") + SanctionListCoreTests.ListFile("8", "Bernd Brandt") + "</list>");
            try
            {
                var inquiry = new SanctionListInquiry(config);
                var plugin = new HRPlugin();
                var target = plugin.GetBatchTargets().Single();

                plugin.ExecuteBatchInquiry(target, inquiry, "Test");

                // The first run leaves one finished run row with TAN 1 for database key HR01.
                Assert.Equal(1, Assert.Single(Rows(db, "SELECT [TAN] FROM [HR_SANCTION_RUN] WHERE [STARTDATE] IS NOT NULL AND [ENDDATE] IS NOT NULL AND [DBKEY] = 'HR01'"))[0]);
                // Karl von Berg has left; employee 1 matches, employee 2 does not.
                Assert.Equal(new[] { "1:1", "2:0" }, Rows(db, "SELECT [PANR], [INQ_STATUS] FROM [HR_SANCTION_EMP_SESSION] ORDER BY [PANR]").Select(r => $"{r[0]}:{r[1]}"));
                // Bernd Brandt (state "Absage") is dropped by the filter before the check.
                var applicants = Rows(db, "SELECT [AP_ANR] FROM [HR_SANCTION_APPL_SESSION]").Select(r => (int)r[0]).ToList();
                Assert.Equal(18, applicants.Count);
                Assert.DoesNotContain(1001, applicants);
                // DISTINCT folds repeated rows into one: TYP 1 is the employee side, number 1,
                // list entry 7, and MATCHSTATUS 0 is read as a short.
                var match = Assert.Single(Rows(db, "SELECT DISTINCT [TYP], [NUMMER], [MAINID], [MATCHSTATUS] FROM [HR_SANCTION_MATCH]"));
                Assert.Equal(new object[] { 1, 1, "7", (short)0 }, match);
                // After the first run, employee 1's reference carries STATUS 2 and employee 2's
                // carries 0.
                Assert.Equal(new[] { "1:2", "2:0" }, Rows(db, "SELECT [NUMMER], [STATUS] FROM [HR_SANCTION_REFERENCE] WHERE [TYP] = 1 ORDER BY [NUMMER]").Select(r => $"{r[0]}:{r[1]}"));
                Assert.Single(Rows(db, "SELECT [MAINID] FROM [HR_SANCTION_ARCHIVE] WHERE [LISTID] = 'EU' AND [MAINID] = '7'"));

                // A decision of an earlier run is taken over; an archived entry newer in the list is updated.
                MatchHandler.ChangeMatchStatus(db, "tester", "1,2,3", MatchStatus.Confirmed, "");
                // Backdates the archive row and clears SOURCE, so the second run must rewrite that
                // row from the list file.
                db.ExecuteSQL("UPDATE [HR_SANCTION_ARCHIVE] SET [EDITDATE] = '2001-01-01', [SOURCE] = NULL");
                plugin.ExecuteBatchInquiry(target, inquiry, "Test");

                // There are now two finished runs. Every match row, new ones included, holds 1, so
                // the earlier confirmation carries into the second run, and employee 1's reference
                // moves from 2 to 1.
                Assert.Equal(2, Rows(db, "SELECT [TAN] FROM [HR_SANCTION_RUN] WHERE [ENDDATE] IS NOT NULL").Count);
                Assert.All(Rows(db, "SELECT [MATCHSTATUS] FROM [HR_SANCTION_MATCH]"), r => Assert.Equal((short)1, r[0]));
                Assert.Equal(new[] { "1:1", "2:0" }, Rows(db, "SELECT [NUMMER], [STATUS] FROM [HR_SANCTION_REFERENCE] WHERE [TYP] = 1 ORDER BY [NUMMER]").Select(r => $"{r[0]}:{r[1]}"));
                // SOURCE is filled again with R-7 from the list file's source element.
                Assert.Equal("R-7", Assert.Single(Rows(db, "SELECT [SOURCE] FROM [HR_SANCTION_ARCHIVE]"))[0]);
            }
            finally
            {
                // The settings file and the list folder are removed even when an assertion fails,
                // so later tests start without them.
                File.Delete(HRPluginSettings.FilePath);
                Directory.Delete(config.Reguvis.LocalDataBasePath, true);
            }
        }

        [Fact]
        public void MatchStatusChangesByIdTextAndListAndRefreshesThePeople()
        {
            var db = FreshDatabase();
            // Seeds one run: employee 5 with matches 11 and 12, applicant 1000 with match 13,
            // references for both, and every match at status 0.
            db.ExecuteSQL("INSERT INTO [HR_SANCTION_RUN] ([TAN], [DBKEY], [MANDANTID]) VALUES (1, 'HR01', 1)");
            db.ExecuteSQL("INSERT INTO [HR_SANCTION_EMP_SESSION] ([TAN], [PANR], [INQ_STATUS]) VALUES (1, 5, 1)");
            db.ExecuteSQL("INSERT INTO [HR_SANCTION_APPL_SESSION] ([TAN], [AP_ANR], [INQ_STATUS]) VALUES (1, 1000, 1)");
            db.ExecuteSQL("INSERT INTO [HR_SANCTION_REFERENCE] ([TYP], [MANDT], [DBKEY], [NUMMER]) VALUES (1, 1, 'HR01', 5), (2, 1, 'HR01', 1000)");
            db.ExecuteSQL("INSERT INTO [HR_SANCTION_MATCH] ([MATCH_TAN], [TAN], [TYP], [NUMMER], [MATCHSTATUS]) VALUES (11, 1, 1, 5, 0), (12, 1, 1, 5, 0), (13, 1, 2, 1000, 0)");
            // Joins match ids with their statuses, then references as P plus the number; a NULL
            // STATUS prints as nothing after the colon.
            Func<string> state = () => string.Join(" ",
                Rows(db, "SELECT [MATCH_TAN], [MATCHSTATUS] FROM [HR_SANCTION_MATCH] ORDER BY [MATCH_TAN]").Select(r => $"{r[0]}:{r[1]}")
                .Concat(Rows(db, "SELECT [NUMMER], [STATUS] FROM [HR_SANCTION_REFERENCE] ORDER BY [NUMMER]").Select(r => $"P{r[0]}:{r[1]}")));

            // The id text mixes the ; and , separators, a non-number and a repeat of 11. Only
            // match 11 changes, employee 5's reference becomes 1, and applicant 1000's stays NULL.
            MatchHandler.ChangeMatchStatus(db, "tester", "11;x,11", MatchStatus.Confirmed, "bestätigt");
            Assert.Equal("11:1 12:0 13:0 P5:1 P1000:", state());

            // The list overload marks 12 and 13 as false matches (-1). Employee 5 stays at 1 while
            // 11 is still confirmed, and applicant 1000, whose only match is now false, gets 0.
            MatchHandler.ChangeMatchStatus(db, "tester", new List<int> { 12, 13 }, MatchStatus.FalseMatch, "");
            Assert.Equal("11:1 12:-1 13:-1 P5:1 P1000:0", state());
            // The memo given with the first call stays on match 11.
            Assert.Equal("bestätigt", Rows(db, "SELECT [MEMO] FROM [HR_SANCTION_MATCH] WHERE [MATCH_TAN] = 11")[0][0]);
        }

        [Fact]
        public void SettingsWindowEditsAConnectionAgainstTheHrApi()
        {
            var connection = Connection();
            // Cleared so that the key can only come from the database combo.
            connection.DatabaseKey = null;
            var settings = new HRPluginSettings();
            settings.Connections.Data.Add(connection);
            using (var form = new HRPluginSettingsForm(settings))
            {
                form.Show();
                // Show and DoEvents create the handles and run the load events before any field is
                // read.
                Application.DoEvents();
                var editor = Field<hRApiConnectionEditor>(form, "editor");
                var url = Field<ButtonEdit>(editor, "buttonEdit2");
                var password = Field<ButtonEdit>(editor, "buttonEdit1");
                var databases = Field<ImageComboBoxEdit>(editor, "databaseCombo");
                var companies = Field<ImageComboBoxEdit>(editor, "imageComboBox2");
                // Protected handlers are invoked directly: OnDropDown loads a combo's list without
                // opening it, and OnButtonClick presses an editor button.
                var dropDown = typeof(ComboBox).GetMethod("OnDropDown", Hidden);
                var click = typeof(ButtonEdit).GetMethod("OnButtonClick", Hidden);
                Assert.Equal(HrUrl, url.Text);

                dropDown.Invoke(databases, new object[] { EventArgs.Empty });
                Assert.Contains("Personal Test", databases.Properties.Items.Select(i => i.Description));
                // Picking a database writes its key straight into the connection, before any save.
                databases.EditValue = "HR01";
                Assert.Equal("HR01", connection.DatabaseKey);
                dropDown.Invoke(companies, new object[] { EventArgs.Empty });
                Assert.Equal(new[] { "Muster GmbH", "Beispiel AG" }, companies.Properties.Items.Select(i => i.Description));

                Assert.True(password.Properties.UseSystemPasswordChar);
                Assert.Equal("Geheim!42", password.Text);
                // The button tagged show unmasks the password, and leaving the field masks it
                // again.
                click.Invoke(password, new object[] { password.Properties.Buttons.First(b => (string)b.Tag == "show") });
                Assert.False(password.Properties.UseSystemPasswordChar);
                typeof(Control).GetMethod("OnLeave", Hidden).Invoke(password, new object[] { EventArgs.Empty });
                Assert.True(password.Properties.UseSystemPasswordChar);

                // The URL editor's first button tests the connection and reports success in
                // exactly one message box; a malformed URL gets exactly one error box.
                var texts = ClosingMessageBoxes(() => click.Invoke(url, new object[] { url.Properties.Buttons[0] }));
                Assert.StartsWith("Verbindung erfolgreich: ", Assert.Single(texts));
                url.EditValue = "kein Ort";
                texts = ClosingMessageBoxes(() => click.Invoke(url, new object[] { url.Properties.Buttons[0] }));
                Assert.Contains("keine gültige Firmen URL", Assert.Single(texts));
                // A list that can't be fetched is asked for once, not again from the drop-down it opens.
                databases.DroppedDown = false;
                // The drop-down is closed first so that setting DroppedDown opens it afresh.
                Assert.Single(ClosingMessageBoxes(() => databases.DroppedDown = true));

                ((Button)form.AcceptButton).PerformClick();
            }
            try
            {
                var saved = HRPluginSettings.Load().Connections.Data.Single();
                Assert.Equal("HR01", saved.DatabaseKey);
                Assert.Equal("Geheim!42", saved.PasswordResolved);
            }
            finally
            {
                File.Delete(HRPluginSettings.FilePath);
            }
        }

        [Fact]
        public void SettingsWindowEditsTheRowSelectedByItsHeader()
        {
            var settings = new HRPluginSettings();
            settings.Connections.Data.Add(Connection());
            settings.Connections.Data.Add(new HRApisettings { User = "zweiter" }); // as "Neu" makes it: no URL yet
            using (var form = new HRPluginSettingsForm(settings))
            {
                form.Show();
                Application.DoEvents();
                var grid = Field<DataGridView>(form, "grid");
                // Selecting the second grid row loads that connection into the editor.
                grid.Rows[1].Selected = true;
                var user = Field<TextEdit>(Field<hRApiConnectionEditor>(form, "editor"), "textEdit1");
                Assert.Equal("zweiter", user.Text);
                // A typed value reaches the picked connection alone, not the one edited before.
                user.Text = "dritter";
                // The first connection keeps its own user.
                Assert.Equal(new[] { Connection().User, "dritter" }, settings.Connections.Data.Select(c => c.User));
                // ValidateChildren pushes the remaining editor values, after which the second
                // connection's Database reads as an empty string.
                form.ValidateChildren();
                Assert.Equal(new[] { "Personal Test", "" }, settings.Connections.Data.Select(c => c.Database));
                // Löschen of the first connection edits the one left.
                grid.ClearSelection();
                grid.Rows[0].Selected = true;
                // Removing the selected first row leaves the second one, which the editor now
                // shows.
                Field<Button>(form, "removeButton").PerformClick();
                Assert.Equal("dritter", user.Text);
            }
        }

        [Fact]
        public void PriteBexCheckTellsACompatibleFromAnIncompatibleDatabase()
        {
            var db = FreshDatabase();
            using (var form = new Form())
            {
                var control = new PriteBexConnectionControl(PriteBex());
                form.Controls.Add(control);
                form.Show();
                var verify = Field<SimpleButton>(control, "cButtonVerify");
                // PerformClick is passed as the action, so the click runs while the timer closes
                // the box. The verify button calls the database compatible while pid.sanMethods
                // exists and incompatible after that table is dropped.
                Assert.Contains("verfügbar und kompatibel", Assert.Single(ClosingMessageBoxes(verify.PerformClick)));

                db.ExecuteSQL("DROP TABLE [pid.sanMethods]");
                Assert.Contains("nicht kompatibel", Assert.Single(ClosingMessageBoxes(verify.PerformClick)));
            }
        }

        [Fact]
        public void TraceLogProviderWritesThroughTraceLog()
        {
            var output = new StringWriter();
            var listener = new TextWriterTraceListener(output);
            // A listener on Trace captures what the provider writes; removing it in finally keeps
            // later output out of this writer.
            Trace.Listeners.Add(listener);
            try
            {
                var logger = new TraceLogProvider();
                logger.Debug("Suche gestartet");
                logger.Warn("Tabelle fehlt");
                logger.Err(new InvalidOperationException("kaputt"));
            }
            finally
            {
                Trace.Listeners.Remove(listener);
            }
            var text = output.ToString();
            // Debug is written with the INFO label and Warn with ERROR; an exception is written as
            // ERROR with its type and message.
            Assert.Contains("INFO Suche gestartet", text);
            Assert.Contains("ERROR Tabelle fehlt", text);
            Assert.Contains("ERROR System.InvalidOperationException: kaputt", text);
        }
    }
}
