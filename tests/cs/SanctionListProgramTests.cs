/*
 * Tests the sanction-list program against a local download server on port 47311 and against the
 * file the task registration helper keeps, each test building its own configuration or context.
 * StandIn gives a downloader one list in a fresh temp folder. The download tests run Execute and
 * then inspect DownloadItems. Other tests drive Program.Main and read its trace output, or load
 * the test assembly as a plugin under a temporary licence. Every test deletes the folders, files,
 * listeners or licence it created.
 */
using BELREVEX.Sanktionslisten;
using BELREVEX.Sanktionslisten.Core.Batch;
using BELREVEX.Sanktionslisten.Core.Config.Reguvis;
using BELREVEX.Sanktionslisten.Core.Files.Download;
using BELREVEX.Sanktionslisten.Core.Licensing;
using BELREVEX.Sanktionslisten.Core.Main;
using BELREVEX.Sanktionslisten.Core.Shared;
using BELREVEX.Sanktionslisten.Core.Shared.Files;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using Xunit;

namespace tests.cs
{
    /// <summary>
    /// The sanction-list program, its downloads from the Reguvis stand-in (stubs/Reguvis, started
    /// by build-and-test.sh on localhost:47311) and its task registration helper stand-in.
    /// </summary>
    public class SanctionListProgramTests
    {
        /// <summary>
        /// Builds a configuration with one list whose id, display name and download path are all
        /// the list argument, and whose data, temp and archive folders sit under one new temp
        /// folder.
        /// </summary>
        private static ReguvisConfig StandIn(string list, string prefix)
        {
            var folder = SanctionListCoreTests.TempFolder();
            var config = new ReguvisConfig
            {
                LocalDataBasePath = Path.Combine(folder, "Data"), LocalTempPath = Path.Combine(folder, "Temp"),
                LocalArchivePath = Path.Combine(folder, "Archive"), DownloadURL = "http://localhost:47311/download",
                Username = "demo", PasswordEncrypted = Encryption.Encrypt("demo"),
            };
            // The prefix must match the file names the server offers for this list, such as eu_
            // for EU.
            config.ListTypes.Add(new SanctionListConfig { ListId = list, DisplayName = list, FileNamePrefix = prefix, DownloadPath = list });
            return config;
        }

        [Fact]
        public void NewListFileIsDownloadedArchivedAndNotFetchedAgain()
        {
            var config = StandIn("EU", "eu_");
            // Pre-fills the archive with three older zips so the test can check how the archive is
            // trimmed after a new file arrives.
            var archive = Directory.CreateDirectory(Path.Combine(config.LocalArchivePath, "EU"));
            foreach (var n in new[] { 1, 2, 3 })
            {
                File.WriteAllText(Path.Combine(archive.FullName, $"eu_000{n}.zip"), "");
                // The pause gives each zip a distinct write time, so which file counts as oldest
                // does not depend on timing.
                System.Threading.Thread.Sleep(20);
            }
            var downloader = new SanctionListDownloader(config);
            downloader.Execute();

            var item = downloader.DownloadItems.Single();
            Assert.Equal(string.Empty, item.ErrorMessage);
            Assert.Equal("eu_0012.xml", item.CurrentFileInfo.FileName);
            Assert.Equal(new[] { "eu_0012.xml" }, Directory.GetFiles(Path.Combine(config.LocalDataBasePath, "EU")).Select(Path.GetFileName));
            // Four zips would exist after the download, but only three remain: the oldest,
            // eu_0001, is gone and eu_0012.zip is added.
            Assert.Equal(new[] { "eu_0002.zip", "eu_0003.zip", "eu_0012.zip" }, archive.GetFiles().Select(f => f.Name).OrderBy(n => n));

            // A second check right after the download must find nothing new, because eu_0012.xml
            // is already the current file.
            downloader.CheckForNewFiles();
            Assert.False(item.DownloadRequired);
            Assert.Equal("eu_0012.xml", item.NewFileName);
            // Deletes the parent of the data folder, which is the temp folder StandIn created.
            Directory.Delete(Path.GetDirectoryName(config.LocalDataBasePath), true);
        }

        [Fact]
        public void DamagedFileAndWrongCredentialsAreRefused()
        {
            var config = StandIn("BAD", "bad_");
            var downloader = new SanctionListDownloader(config);
            downloader.Execute();
            var item = downloader.DownloadItems.Single();
            // The BAD list gives a file that fails the check, so no current file is recorded and
            // the error text carries the check's message.
            Assert.StartsWith("Die Prüfung der Sanktionslistendatei ist fehlgeschlagen", item.ErrorMessage);
            Assert.Null(item.CurrentFileInfo);

            // With the correct password this call must not throw. With a wrong one it throws a
            // plain Exception with a fixed German message.
            SanctionListDownloader.TestCredentials(config);
            config.PasswordEncrypted = Encryption.Encrypt("falsch");
            var error = Assert.Throws<Exception>(() => SanctionListDownloader.TestCredentials(config));
            Assert.Equal("Benutzername oder Kennwort ist falsch.", error.Message);
            Directory.Delete(Path.GetDirectoryName(config.LocalDataBasePath), true);
        }

        [Fact]
        public void TaskIsRegisteredAndDeletedThroughTheHelper()
        {
            // The helper keeps registered task names one per line in this file, so the test checks
            // registration by reading its lines.
            var file = Path.Combine(FolderProvider.GetBaseFolder(), "TaskScheduler.tasks.txt");
            var task = new TaskManager(new ApplicationContext()).CreateNewTask();
            task.Name = "CoreTest Register";
            TaskManager.ExecRegisterTaskAsAdmin(task);
            Assert.Contains("CoreTest Register", File.ReadAllLines(file));
            TaskManager.ExecDeleteTaskAsAdmin(task);
            Assert.DoesNotContain("CoreTest Register", File.ReadAllLines(file));
        }

        [Fact]
        public void ProgramStopsATaskAtTheLicenceCheck()
        {
            var output = new StringWriter();
            var listener = new TextWriterTraceListener(output);
            Trace.Listeners.Add(listener);
            try
            {
                // A task run still returns 0 even when the licence check stops it, while a missing
                // or unknown argument returns 1.
                Assert.Equal(0, Program.Main(new[] { "--task:CoreTestMissing" }));
                Assert.Equal(1, Program.Main(new string[0]));
                Assert.Equal(1, Program.Main(new[] { "--what" }));
            }
            finally
            {
                Trace.Listeners.Remove(listener);
                // Removes the listeners named Program and ProgramLog by name, so later tests do
                // not write to them.
                Trace.Listeners.Remove(nameof(Program));
                Trace.Listeners.Remove(nameof(Program) + "Log");
            }
            var text = output.ToString();
            Assert.Contains("Auftrag CoreTestMissing gestartet.", text);
            Assert.Contains("System.Exception: Keine gültige Lizenz vorhanden.", text);
            // This message is missing because the licence failure ends the task before its end is
            // logged.
            Assert.DoesNotContain("Auftrag CoreTestMissing beendet.", text);
            Assert.Contains("Es wurde kein Parameter angegeben.", text);
            Assert.Contains("Unbekannter Parameter: --what", text);
        }

        [Fact]
        public void TaskManagerOffersTheLicensedTargetsOfThePlugins()
        {
            var plugin = Path.Combine(Directory.CreateDirectory(FolderProvider.GetPluginsFolder()).FullName, "tests.cs.dll");
            // Copies this test assembly into the plugins folder so that ApplicationContext finds
            // CoreTestPlugin.
            File.Copy(typeof(SanctionListCoreTests.TestPlugin).Assembly.Location, plugin, true);
            try
            {
                var context = new ApplicationContext();
                Assert.Contains(context.AllPlugins, p => p.Name == "CoreTestPlugin");

                // Grants both the plugin feature and its EMP feature. The test then expects
                // exactly one target from the plugin, Personal with id DB1.
                License.Create(new Belrevex.Licenses.Model.License { Valid = true, Features = new List<string> { "CoreTestPlugin", "CoreTestPlugin-EMP" } });
                var manager = new TaskManager(context);
                var target = Assert.Single(manager.CreateNewTask().Targets, t => t.PluginName == "CoreTestPlugin");
                Assert.Equal("Personal", target.TargetName);
                Assert.Equal("DB1", target.TargetID);
            }
            finally
            {
                // Calling Create with no argument removes the test licence again, so later tests
                // are not affected by it.
                License.Create();
                File.Delete(plugin);
            }
        }
    }
}
