/*
 * Checks the framework built from the console's settings and the providers that run on it. It
 * covers the user and databases it takes over, ReplaceInstance swapping registered services, the
 * layout provider's per-user and shared rows in APP_Layouts, and the company picker. The framework
 * is one shared instance, so tests that change it or its data put the old state back in finally.
 */
using System;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using Belrevex.Essentials;
using DevExpress.XtraEditors;
using DevExpress.XtraGrid;
using renralin.core;
using renralin.core.Contracts;
using renralin.core.Models;
using renralin.core.Views;
using Xunit;

namespace tests.cs.Core
{
    /// <summary>The framework that part 002 builds from the console, and its providers on it.</summary>
    public class ProviderTests
    {
        [Fact]
        public void CreateRenralinFramework_TakesTheConsolesDatabasesAndUser_AndReplaceInstanceSwapsServices()
        {
            var f = CoreFixture.Framework;
            // CreateRenralinFramework returns the same instance the fixture holds.
            Assert.Same(f, Framework.CreateRenralinFramework());
            Assert.Equal((7, "tester", "Test User", true), (f.User.Id, f.User.Login, f.User.FullName, f.User.Admin));
            Assert.Equal("core002_app", CoreFixture.App.InitialCatalog);
            Assert.Equal("core002_ol", CoreFixture.OfficeLine.InitialCatalog);
            Assert.Equal("core002_global", ((ConnectionData)f.SageGlobalConnection).InitialCatalog);

            var user = f.User;
            var provider = f.ApplicationProvider;
            try
            {
                var other = new UserData("Vertretung", false);
                var otherProvider = new renralinProvider();
                // Without a name the service is replaced by its type; given the name "Benutzer"
                // the call throws ArgumentNullException.
                Assert.True(f.ReplaceInstance(other));
                Assert.True(f.ReplaceInstance<IApplicationProvider>(otherProvider));
                Assert.Same(other, f.User);
                Assert.Same(otherProvider, f.ApplicationProvider);
                Assert.Throws<ArgumentNullException>(() => f.ReplaceInstance(other, "Benutzer"));
            }
            finally
            {
                // The names "User" and "ApplicationProvider" restore the original services for the
                // other tests.
                f.ReplaceInstance(user, "User");
                f.ReplaceInstance(provider, "ApplicationProvider");
            }
        }

        /// <summary>
        /// Removing a column and adding it again puts it last in the display order.
        /// </summary>
        private static void MoveLast(DataGridView grid, string name)
        {
            var column = grid.Columns[name];
            grid.Columns.Remove(column);
            grid.Columns.Add(column);
        }

        [Fact]
        public void LayoutProvider_SavesLoadsAndTransfersAFormAndAGrid()
        {
            CoreFixture.App.ExecuteSQL("DELETE FROM APP_Layouts");
            var layouts = new LayoutProvider(CoreFixture.Framework);
            using (var form = new Form { Name = "frmLayout", StartPosition = FormStartPosition.Manual, Bounds = new Rectangle(10, 20, 300, 200) })
            {
                var grid = new GridControl { Name = "grid" };
                grid.Columns.Add("A", "A");
                grid.Columns.Add("B", "B");
                grid.Columns["A"].Width = 80;
                form.Controls.Add(grid);

                // The second grid save below replaces this one with width 120 and order B, A. The
                // later width of 150 and the move of B are never saved, so loading must bring back
                // 120, order BA and the form's first bounds.
                layouts.SaveLayout(form);
                layouts.SaveLayout(grid);
                form.Bounds = new Rectangle(50, 60, 400, 300);
                grid.Columns["A"].Width = 120;
                MoveLast(grid, "A");
                layouts.SaveLayout(grid);
                grid.Columns["A"].Width = 150;
                MoveLast(grid, "B");
                layouts.LoadLayout(form);
                layouts.LoadLayout(grid);
                Assert.Equal(new Rectangle(10, 20, 300, 200), form.Bounds);
                Assert.Equal(120, grid.Columns["A"].Width);
                Assert.Equal("BA", string.Concat(grid.Columns.Cast<DataGridViewColumn>().OrderBy(c => c.DisplayIndex).Select(c => c.Name)));

                // Transferring the grid twice still leaves one shared row; the rows checked below
                // show it beside the admin's own row, with the same layout.
                layouts.TransferLayout(form);
                layouts.TransferLayout(grid);
                layouts.TransferLayout(grid);
                // The shared default stays when the admin has no saved row of their own.
                CoreFixture.App.ExecuteSQL("DELETE FROM APP_Layouts WHERE [User] = '7' AND [TypeName] = 'Form'");
                layouts.TransferLayout(form);
            }
            // Sorted by user, so the shared rows with an empty user come before user 7's row. The
            // grid is stored under gridView1 with type BaseView.
            var rows = CoreFixture.App.GetQueryData("SELECT [User], [Namespace], [Element], [TypeName], [Layout] FROM APP_Layouts ORDER BY [User], [Element]").Rows.Cast<System.Data.DataRow>().ToList();
            Assert.Equal(new[] { "|frmLayout|Form", "|gridView1|BaseView", "7|gridView1|BaseView" },
                rows.Select(r => $"{r["User"]}|{r["Element"]}|{r["TypeName"]}"));
            Assert.All(rows, r => Assert.Equal(typeof(Form).FullName, r["Namespace"]));
            Assert.Equal(rows[2]["Layout"], rows[1]["Layout"]);
            Assert.NotEqual(DBNull.Value, rows[0]["Layout"]);
        }

        [Fact]
        public void MandantenProvider_AsksOnlyWhenThereAreSeveralCompanies()
        {
            var sage = CoreFixture.OfficeLine;
            // Runs on each idle tick until the picker is visible, then unhooks itself, selects the
            // second company and clicks OK, so the modal SelectMandant call returns without anyone
            // at the screen.
            void PickSecond(object sender, EventArgs e)
            {
                var selector = Application.OpenForms.OfType<MandanteSelector>().FirstOrDefault(s => s.Visible);
                if (selector == null) return;
                Application.Idle -= PickSecond;
                selector.Controls.OfType<ListBoxControl>().Single().SelectedIndex = 1;
                ((Button)selector.AcceptButton).PerformClick();
            }
            Application.Idle += PickSecond;
            var picked = new MandantenProvider(CoreFixture.Framework).SelectMandant();
            Assert.Equal((2, "Beispiel AG"), (picked.Id, picked.Name));

            // With one company left SelectMandant is expected to return it without a dialog.
            sage.ExecuteSQL("DELETE FROM KHKMandanten WHERE Mandant = 2");
            try
            {
                var single = new MandantenProvider(CoreFixture.Framework).SelectMandant();
                Assert.Equal((1, "Musterfirma GmbH"), (single.Id, single.Name));
            }
            finally
            {
                // Puts the removed company back so later tests see both.
                sage.ExecuteSQL("INSERT INTO KHKMandanten (Mandant, Eigenschaft, Wert) VALUES (2, 1, N'Beispiel AG')");
            }
        }
    }
}
