/*
 * Tests the console's views and window helpers on real WinForms windows. It covers the list view
 * built from the coretest plugin's controls and its toolbar, parameter parsing in form tags, the
 * wait overlay's counting, message boxes answered from Application.Idle, typed list-box helpers
 * and per-user temp files. Tests that show a window call Application.DoEvents so its load and
 * shown events run before the asserts.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using DevExpress.XtraEditors;
using renralin.console.shared;
using renralin.core;
using renralin.core.Extensions;
using renralin.core.Models;
using renralin.core.Views;
using renralin.plugins.console.coretest;
using Xunit;

namespace tests.cs.Core
{
    /// <summary>Part 002's views and window helpers (under Xvfb).</summary>
    public class ViewTests
    {
        [Fact]
        public void TemplateView_OfAMenuEntry_HostsTheWrappedControls()
        {
            var framework = CoreFixture.Framework;
            using (var view = (abxListEditElement)new CorePlugin().goGetForm("liste"))
            {
                // The parameter is text in "Key:=Value;" pairs, which the control later reads back
                // as a Kunde.
                view.Tag = new clsFormTag("liste", null) { Parameter = "Name:=Meier;Nummer:=4711;" };
                view.Show();
                // Lets the view's load and shown events run, so the wrapped controls are placed
                // and shown once.
                Application.DoEvents();
                var split = view.Controls.OfType<SplitContainer>().Single();
                var master = (KundenControl)split.Panel1.Controls[0];
                var slave = (KundenControl)split.Panel2.Controls[0];
                // The master control gets the hosting view, the framework and the form key, and
                // has been shown exactly once.
                Assert.Equal((view, framework, "liste", 1), (master.Host, master.Framework, master.Data.Key, master.ShownCount));
                Assert.Same(view, slave.Host);
                var kunde = master.Data.GetParameter<Kunde>();
                Assert.Equal(("Meier", 4711), (kunde.Name, kunde.Nummer));

                var bar = view.Controls.OfType<ToolStrip>().Single(t => !(t is MenuStrip));
                var menu = view.Controls.OfType<MenuStrip>().Single();
                // Changing by id reaches every item with that id, so both items read "Anlegen".
                // The test checks only the first item's Enabled flag.
                view.ChangeButtonText(KundenWrapper.NewId, "Anlegen");
                view.ChangeButtonEnabled(KundenWrapper.NewId, false);
                Assert.Equal(new[] { "Anlegen", "Anlegen", "Mehr", "Mehr" }, bar.Items.Cast<ToolStripItem>().Select(i => i.Text));
                Assert.False(bar.Items[0].Enabled);
                Assert.Equal(new[] { "Export" }, ((ToolStripMenuItem)menu.Items[0]).DropDownItems.Cast<ToolStripItem>().Select(i => i.Text));
                Assert.Equal("Kunden", view.Text);

                // The first Close leaves the view open and the second one closes it.
                view.Close();
                Assert.True(view.Visible);
                view.Close();
                Assert.False(view.Visible);
            }
        }

        [Fact]
        public void TemplateView_OpenedInTheConsoleBesideAnotherTab_InitializesItsControlsBeforeShowingThem()
        {
            var framework = CoreFixture.Framework;
            // The console's real main view, with one tab open before the list view is added.
            using (var main = new renralin.console.views.MainView())
            {
                main.Show();
                main.AddForm(new Form { Text = "Offen" });
                var view = (abxListEditElement)new CorePlugin().goGetForm("liste");
                view.Tag = new clsFormTag("liste", null);
                main.AddForm(view);
                Application.DoEvents();
                var master = (KundenControl)view.Controls.OfType<SplitContainer>().Single().Panel1.Controls[0];
                // ShownUninitialized being false means no Shown event reached the control before
                // it had its framework.
                Assert.Equal((framework, 1, false), (master.Framework, master.ShownCount, master.ShownUninitialized));
            }
        }

        [Fact]
        public void FormTag_GetParameter_TakesTheObjectOrFillsOneFromText()
        {
            var kunde = new Kunde { Name = "Meier" };
            // An object of the asked type is returned as it is. Text in "key:=value" pairs fills a
            // new object with keys of any case, and text with no pairs gives null.
            Assert.Same(kunde, new FormTag("k", kunde).GetParameter<Kunde>());
            var parsed = new FormTag("k", "nummer:=12;name:=Schmidt").GetParameter<Kunde>();
            Assert.Equal(("Schmidt", 12), (parsed.Name, parsed.Nummer));
            Assert.Null(new FormTag("k", "ohne Parameter").GetParameter<Kunde>());
        }

        [Fact]
        public void WaitProvider_KeepsOneOverlayUntilTheLastWaitEnds()
        {
            using (var form = new Form())
            {
                form.Show();
                var waiter = new WaitProvider(form);
                // Counts the open forms owned by the form, which is how the overlay shows up.
                int Overlays() => Application.OpenForms.Cast<Form>().Count(f => f.Owner == form);

                // Waits are counted: two shows give one overlay, and it stays until the second
                // hide. HideAllWaiters ends every open wait at once.
                waiter.ShowWaiter();
                waiter.ShowWaiter();
                Assert.Equal(1, Overlays());
                waiter.HideWaiter();
                Assert.Equal(1, Overlays());
                waiter.HideWaiter();
                Assert.Equal(0, Overlays());
                waiter.ShowWaiter();
                waiter.ShowWaiter();
                waiter.HideAllWaiters();
                Assert.Equal(0, Overlays());
            }
        }

        [Fact]
        public void MessageboxProvider_AsksWithItsTitleAndGivesTheAnswer()
        {
            var seen = new List<string>();
            // Hooks a one-time Idle handler that finds the visible modal box, records its title
            // and closes it with the given result. It must be hooked before the blocking call it
            // answers.
            void Answer(DialogResult result)
            {
                void OnIdle(object s, EventArgs e)
                {
                    var box = Application.OpenForms.Cast<Form>().FirstOrDefault(f => f.Visible && f.Modal);
                    if (box == null) return;
                    Application.Idle -= OnIdle;
                    seen.Add(box.Text);
                    box.DialogResult = result;
                }
                Application.Idle += OnIdle;
            }

            Answer(DialogResult.Yes);
            Assert.True(MessageboxProvider.AskYesNo("Speichern?"));
            Answer(DialogResult.Cancel);
            Assert.Equal(DialogResult.Cancel, MessageboxProvider.AskYesNoCancel("Speichern?", "Kunden"));
            Answer(DialogResult.Cancel);
            Assert.False(MessageboxProvider.AskContinue("Weiter?"));
            // Without a title the box uses "app.box"; "Kunden" is the title passed in.
            Assert.Equal(new[] { "app.box", "Kunden", "app.box" }, seen);
        }

        [Fact]
        public void ListBoxControlExtensions_FillAndReadTypedKeys()
        {
            using (var list = new ListBoxControl { SelectionMode = SelectionMode.MultiExtended })
            {
                list.AddItem(9, "weg");
                // The false flag keeps the item added above, and the keys keep their insert order
                // 9, 1, 2.
                list.AddItems(new Dictionary<int, string> { { 1, "eins" }, { 2, "zwei" } }, false);
                Assert.Equal(new Dictionary<int, string> { { 9, "weg" }, { 1, "eins" }, { 2, "zwei" } }, list.GetAllItems<int>());
                list.SelectedIndices.Add(0);
                list.SelectedIndices.Add(2);
                // Items show their text, while the typed helpers return their keys.
                Assert.Equal(new[] { "weg", "eins", "zwei" }, list.Items.Cast<object>().Select(i => i.ToString()));
                Assert.Equal(9, list.GetSelectedItem<int>());
                // Selected keys come in list order: index 0 gives 9 and index 2 gives 2.
                Assert.Equal(new List<int> { 9, 2 }, list.GetSelectedItems<int>());
                // The keys are ints, so asking for a string key gives null.
                Assert.Null(list.GetSelectedItem<string>());
                Assert.Equal(new Dictionary<int, string> { { 9, "weg" }, { 1, "eins" }, { 2, "zwei" } }, list.GetAllItems<int>());
                // Passing null empties the list.
                list.AddItems<int>(null);
                Assert.Empty(list.Items);
            }
        }

        [Fact]
        public void TempMananger_RemovesItsFilesAndTheUsersFolderOnDispose()
        {
            // The user id, 7, names the subfolder the temp file goes in.
            Assert.Equal(7, CoreFixture.Framework.User.Id);
            var file = TempMananger.GetTempFile("pdf");
            File.WriteAllText(file, "x");
            // Temp files go to Temp/<user id> beside the assembly, with the asked extension.
            Assert.Equal(Path.Combine(Path.GetDirectoryName(typeof(TempMananger).Assembly.Location), "Temp", "7"), Path.GetDirectoryName(file));
            Assert.EndsWith(".pdf", file);

            // Dispose deletes the files it handed out and the user's temp folder itself.
            TempMananger.Dispose();
            Assert.False(File.Exists(file));
            Assert.False(Directory.Exists(TempMananger.TempDirectory));
        }
    }
}
