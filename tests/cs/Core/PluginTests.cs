/*
 * Tests the console's plugin layer with the coretest plugin: its answers to console messages, form
 * lookups and entry calls, the core assembly loaded as an event-catcher plugin, and the
 * application provider running a command and a view through the shared plugin services. CorePlugin
 * keeps its Tabs flag and Calls log in static state, so tests set and clear them first. Anything
 * registered with the singleton services or with abxEventProvider is removed in a finally block so
 * later tests start from the same state.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using renralin.console.plugins.@interface;
using renralin.console.shared;
using renralin.core.Models;
using renralin.core.Views;
using renralin.plugins.console.coretest;
using Xunit;

namespace tests.cs.Core
{
    /// <summary>The console's main window as plugins see it: it keeps the forms it is given.</summary>
    internal class MainView : Form, IMainView
    {
        /// <summary>
        /// Keeps every form the console hands over, so tests can check their names and tags and
        /// dispose them afterwards.
        /// </summary>
        public readonly List<Form> Added = new List<Form>();
        public void AddForm(Form form) => Added.Add(form);
        public void FocusSingleForm(Form oForm) { }
    }

    /// <summary>Part 002's plugins in the console's plugin services.</summary>
    public class PluginTests
    {
        [Fact]
        public void PluginAdapter_AnswersTheConsolesMessages()
        {
            // With Tabs off, the settings form is not offered, as the null from
            // goGetForm("settings") shows.
            CorePlugin.Tabs = false;
            CorePlugin.Calls.Clear();
            var plugin = new CorePlugin();
            bool handled = false;

            // GetMenuItems answers one "Key:=Value;" string per menu entry; the space in the image
            // file name appears as %20.
            Assert.Equal(new[] { @"Section:=Tools;Path:=\Listen\Kunden;Form:=kunden;Image:=my%20icon.png", @"Section:=Tools;Path:=\Aktionen;Command:=export", @"Section:=Tools;Path:=\Liste;Form:=liste" },
                (string[])plugin.goMessage(null, "abx.GetMenuItems", null, ref handled));
            // Form keys are matched regardless of case, and "extra" gives a form that has no menu
            // entry.
            Assert.Equal("frmKunden", plugin.goGetForm("KUNDEN").Name);
            Assert.Equal("frmExtra", plugin.goGetForm("extra").Name);
            Assert.Null(plugin.goGetForm("settings"));
            // "export" is logged as a command, while "drucken" is logged as "show drucken".
            plugin.gEntry("export");
            plugin.gEntry("drucken");
            Assert.Equal(new[] { "export", "show drucken" }, CorePlugin.Calls);

            CorePlugin.Tabs = true;
            Assert.Equal("frmSettings", plugin.goGetForm("Settings").Name);
            // core.Echo answers 41 with 42 and sets handled to true.
            Assert.Equal(42, plugin.goMessage("x", "core.Echo", "41", ref handled));
            Assert.True(handled);
            handled = false;
            // handled is reset so each message's own effect is seen; LicenceRequired answers false
            // and an unknown message answers null.
            Assert.Equal(false, plugin.goMessage("x", "abx.LicenceRequired", null, ref handled));
            Assert.Null(plugin.goMessage("x", "core.Unknown", null, ref handled));
        }

        [Fact]
        public void EventCatcher_LoadedFromRenralinCore_RaisesInitializeAndFrameworkClosing()
        {
            var services = clsPluginServices.GetInstance();
            // renralin.core.dll is expected in the same folder as the adapter's assembly.
            var file = Path.Combine(Path.GetDirectoryName(typeof(PluginAdapter).Assembly.Location), "renralin.core.dll");
            var events = new List<string>();
            EventHandler initialize = (s, e) => events.Add("Initialize"), closing = (s, e) => events.Add("FrameworkClosing");
            abxEventProvider.Initialize += initialize;
            abxEventProvider.FrameworkClosing += closing;
            // The error callback rethrows, so a failed load fails the test instead of being passed
            // over.
            var core = services.LoadPluginSpecial(file, "", ex => throw ex);
            try
            {
                Assert.IsType<abxEventCatcherPlugin>(core.Plugin);
                bool handled = false;
                core.Plugin.goMessage(null, "abx.FrameworkClosing", null, ref handled);
                // Initialize is raised by the load and FrameworkClosing by the message, in that
                // order.
                Assert.Equal(new[] { "Initialize", "FrameworkClosing" }, events);
            }
            finally
            {
                abxEventProvider.Initialize -= initialize;
                abxEventProvider.FrameworkClosing -= closing;
                services.Remove(core);
            }
        }

        [Fact]
        public void RenralinProvider_RunsACommandAndAViewOfALoadedPlugin_AndSendsItAMessage()
        {
            var framework = CoreFixture.Framework;
            CorePlugin.Tabs = true;
            CorePlugin.Calls.Clear();
            var services = clsPluginServices.GetInstance();
            // The plugin is registered from the test assembly's CorePlugin type, not loaded from a
            // file.
            var available = new clsAvailablePlugin(typeof(CorePlugin).Assembly, typeof(CorePlugin).FullName);
            services.Add(available);
            using (var main = new MainView())
            {
                // Views opened by the provider go to the global main form, so it is pointed at
                // this MainView and set back to null in finally.
                mdlGlobalConsole.goApplicationMainForm = main;
                try
                {
                    var provider = framework.ApplicationProvider;
                    // Commands find the plugin by its short name, while ExecuteView below takes
                    // its namespace; 5 is the view's parameter.
                    Assert.True(provider.IsValidPlugin("coretest"));
                    Assert.False(provider.IsValidPlugin("fehlt"));

                    provider.ExecuteCommand("coretest", "export");
                    provider.ExecuteView("renralin.plugins.console.coretest", "kunden", 5);
                    ((CorePlugin)available.Plugin).gEntry("settings");
                    Assert.Equal(new[] { "export", "show settings" }, CorePlugin.Calls);
                    Assert.Equal(new[] { "frmKunden", "frmSettings" }, main.Added.Select(f => f.Name));
                    var tag = (clsFormTag)main.Added[0].Tag;
                    // The added form's tag carries the form key, the parameter and the registered
                    // plugin entry.
                    Assert.Equal(("kunden", (object)5, available), (tag.FormKey, tag.Parameter, tag.Plugin));

                    Assert.Equal(42, provider.PluginMessage<int, int>("coretest", "core.Echo", 41));
                }
                finally
                {
                    main.Added.ForEach(f => f.Dispose());
                    services.Remove(available);
                    mdlGlobalConsole.goApplicationMainForm = null;
                }
            }
        }
    }
}
