/*
 * Checks the sanction-list core without a database or server. It covers inquiry settings through
 * XML and text, and choosing, parsing and validating list files in a temp folder. It also covers
 * saving tasks with each recurrence kind and its schedule text, task targets and scopes, licence
 * checks by feature, and the diagnostics trace. ListFile builds one list entry from an id and a
 * name, TempFolder gives a new folder per call, and TestPlugin serves as a plugin that is its own
 * only batch target. Tests that write tasks, the main configuration, the licence or temp folders
 * remove or reset what they wrote.
 */
using BELREVEX.Sanktionslisten.Core.Batch;
using BELREVEX.Sanktionslisten.Core.Batch.Recurrence;
using BELREVEX.Sanktionslisten.Core.Batch.Tasks;
using BELREVEX.Sanktionslisten.Core.Batch.TaskTargets;
using BELREVEX.Sanktionslisten.Core.Config;
using BELREVEX.Sanktionslisten.Core.Config.Inquiry;
using BELREVEX.Sanktionslisten.Core.Config.Reguvis;
using BELREVEX.Sanktionslisten.Core.Diagnostics;
using BELREVEX.Sanktionslisten.Core.Files;
using BELREVEX.Sanktionslisten.Core.Licensing;
using BELREVEX.Sanktionslisten.Core.Main;
using BELREVEX.Sanktionslisten.Core.Main.Inquiry;
using BELREVEX.Sanktionslisten.Core.Plugins;
using BELREVEX.Sanktionslisten.Core.Resources;
using BELREVEX.Sanktionslisten.Core.Shared.DateRelated;
using BELREVEX.Sanktionslisten.Core.Shared.Files;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Xml.Linq;
using Xunit;

namespace tests.cs
{
    public class SanctionListCoreTests
    {
        /// <summary>
        /// The id fills the entity id, the source text R-id and the name id id-1; validto is left
        /// empty, and the name's issue date is the latest of the three issue dates.
        /// </summary>
        internal static string ListFile(string id, string name) =>
            $"<sanctionEntity id=\"{id}\" dateofissue=\"01.02.2024\"><sanctionEntityHeader dateofissue=\"03.02.2024\" " +
            "kinddesignation=\"person\" sourcetype=\"EU\" entrydate=\"01.02.2024\" validfrom=\"01.02.2024\" validto=\"\">" +
            $"<source>R-{id}</source><remark>Bemerkung</remark></sanctionEntityHeader><sanctionEntityName id=\"{id}-1\" " +
            $"dateofissue=\"05.02.2024\"><wholename1c>{name}</wholename1c></sanctionEntityName></sanctionEntity>";

        internal static string TempFolder()
        {
            // A GUID in the name keeps the folders of separate calls apart; the caller deletes the
            // folder.
            var path = Path.Combine(Path.GetTempPath(), "sl-core-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(path);
            return path;
        }

        [Fact]
        public void InquiryConfigDefaultsSurviveXmlAndSynonymText()
        {
            var config = new InquiryConfig();
            config.InitDefaults();
            // One value is changed after InitDefaults to show that non-default values survive too.
            config.RequiredMatchPercentage = 85;
            var copy = new InquiryConfig();
            // The XML is turned into text and parsed again, so only what is serialised reaches the
            // copy.
            copy.FromXml(XElement.Parse(config.ToXml().ToString()));

            Assert.Equal(85, copy.RequiredMatchPercentage);
            Assert.Equal(0.1m, copy.CommonWordValueFactor);
            Assert.Equal(new[] { 1, 2, 3 }, copy.WordLengthSettings.Items.Select(i => i.WordLength));
            Assert.Equal(new[] { 0.99m, 0.9m, 0.8m }, copy.WordScoreSettings.Items.Select(i => i.LwbWordScore));
            Assert.Equal(config.CommonWords.Words, copy.CommonWords.Words);
            Assert.Contains(copy.SubStringReplacements.Replacements, r => r.Find == "e.k." && r.ReplaceWith == "ek");
            Assert.Equal(config.SynonymWords.Items.Count, copy.SynonymWords.Items.Count);
            Assert.Contains(copy.SynonymWords.Items, i => i.Words.SequenceEqual(new[] { "person", "personen" }) && i.ReplaceWord == "person");

            // The synonym list written as text must read back to exactly the same text.
            var text = copy.SynonymWords.ToString();
            var fromText = new SynonymWordContainer();
            fromText.FromString(text);
            Assert.Equal(text, fromText.ToString());
        }

        [Fact]
        public void NewestListFileIsParsedAndBrokenFileRefused()
        {
            var reguvis = new ReguvisConfig { LocalDataBasePath = TempFolder() };
            var list = new SanctionListConfig { ListId = "EU", DisplayName = "EU-Liste", FileNamePrefix = "eu_" };
            var folder = Directory.CreateDirectory(Path.Combine(reguvis.LocalDataBasePath, "EU")).FullName;
            // Three files: eu_0003 has an empty list, eu_0012 has one entry and eu_0009 holds
            // unclosed XML. eu_0012 is expected as the latest even though eu_0009 is written after
            // it.
            File.WriteAllText(Path.Combine(folder, "eu_0003.xml"), "<list/>");
            File.WriteAllText(Path.Combine(folder, "eu_0012.xml"), "<list>" + ListFile("7", "Max Mustermann") + "</list>");
            File.WriteAllText(Path.Combine(folder, "eu_0009.xml"), "<list>");

            Assert.Equal("eu_0012.xml", SanctionListFileProvider.GetLatestSanctionListFileInfo(reguvis, list).FileName);
            var loaded = SanctionListFileProvider.LoadFromFile(reguvis, list);
            var entity = Assert.Single(loaded.Entities);
            Assert.Equal("EU", loaded.ListId);
            Assert.Equal("R-7", entity.Header.Source);
            Assert.Equal("Max Mustermann", Assert.Single(entity.Names).OriginalName);
            // The effective edit date is the name element's issue date, the latest one in the
            // entry.
            Assert.Equal(new DateTime(2024, 2, 5), entity.EditDateEffective);
            // The empty validto is read as DateTime.MaxValue, meaning no end of validity.
            Assert.Equal(DateTime.MaxValue, entity.Header.ValidTo);

            // Validating the broken file throws exactly Exception, not a subtype, with the German
            // failure text.
            var error = Assert.Throws<Exception>(() => SanctionListFileProvider.ValidateSanctionListFile(list, Path.Combine(folder, "eu_0009.xml")));
            Assert.StartsWith("Die Prüfung der Sanktionslistendatei ist fehlgeschlagen", error.Message);
            Directory.Delete(reguvis.LocalDataBasePath, true);
        }

        [Fact]
        public void TaskIsSavedReadBackAndDeletedWithEachRecurrence()
        {
            // Each recurrence kind is paired with the schedule text expected from RecurrenceInfo;
            // combined flags are named in flag order.
            var recurrences = new Dictionary<IRecurrence, string>
            {
                [new RecurrenceOnce()] = "Einmalig",
                [new RecurrenceDaily { DayInterval = 3 }] = "Alle 3 Tage",
                [new RecurrenceWeekly { WeekInterval = 1, Weekdays = WeekDays.Monday | WeekDays.Friday }] = "Jede Woche am Montag, Freitag",
                [new RecurrenceMonthly { Months = Months.January | Months.March, Days = DaysOfMonth.DaysOfMonth15 | DaysOfMonth.Last }] = "Am 15., letzten Tag der Monate Januar, März",
                [new RecurrenceMonthlyWeekday { Months = Months.December, WeeksOfMonth = WeeksOfMonth.Second, Weekdays = WeekDays.Sunday }] = "Am zweiten Sonntag der Monate Dezember",
            };
            var manager = new TaskManager(new ApplicationContext());
            foreach (var pair in recurrences)
            {
                var task = manager.CreateNewTask();
                // The type name in the task name gives each recurrence kind its own task.
                task.Name = "CoreTest" + pair.Key.GetType().Name;
                task.Description = "Zeile 1\nZeile 2";
                task.StartDate = new DateTime(2025, 1, 2, 3, 4, 0);
                task.Recurrence = pair.Key;
                task.Save();

                // A second TaskManager reads the task back from its saved file, not from the first
                // manager's objects.
                var read = new TaskManager(new ApplicationContext()).GetTask(task.Name);
                Assert.Equal(pair.Key.GetType(), read.Recurrence.GetType());
                Assert.Equal(pair.Value, read.RecurrenceInfo);
                // The \n in the description comes back as Environment.NewLine.
                Assert.Equal("Zeile 1" + Environment.NewLine + "Zeile 2", read.Description);
                Assert.Equal(task.StartDate, read.StartDate);
                // Neither flag is set here, so both must come back with their default of true.
                Assert.True(read.Enabled && read.DownloadNewFilesFirst);

                // Deleting through the first manager removes the file the read task points to.
                manager.DeleteTask(read);
                Assert.False(File.Exists(read.FilePath));
            }
        }

        [Fact]
        public void TaskKeepsItsTargetAndChosenScopes()
        {
            var plugin = new TestPlugin();
            var targets = plugin.GetBatchTargets().Select(t => new BatchInquiryPluginTarget(plugin, t)).ToList();
            var task = new BatchInquiryTask(targets) { Name = "CoreTestTargets" };
            // Scopes[1] is EMP; APP stays off.
            task.Targets[0].Scopes[1].Enabled = true;
            task.Save();
            try
            {
                var read = new BatchInquiryTask(targets, task.FilePath);
                Assert.Equal(new[] { false, true }, read.Targets[0].Scopes.Select(s => s.Enabled));
                // TargetsInfo names the target by its TargetName.
                Assert.Equal("Personal", read.TargetsInfo);
                // The target list passed in stays disabled after the save and the read.
                Assert.False(targets[0].Enabled);
            }
            finally
            {
                File.Delete(task.FilePath);
            }
        }

        [Fact]
        public void ScheduleTextsNameTheChosenFlags()
        {
            // Chosen flags are named in flag order and joined with commas; no flag set gives an
            // empty string.
            Assert.Equal("ersten, dritten, letzten", StringResourceHelper.WeekOfMonthName(WeeksOfMonth.First | WeeksOfMonth.Third | WeeksOfMonth.Last));
            Assert.Equal("Februar, Dezember", StringResourceHelper.MonthName(Months.February | Months.December));
            Assert.Equal("1., 31., letzten", StringResourceHelper.DayOfMonthName(DaysOfMonth.DaysOfMonth1 | DaysOfMonth.DaysOfMonth31 | DaysOfMonth.Last));
            Assert.Equal("Dienstag, Samstag, Sonntag", StringResourceHelper.WeekdaysName(WeekDays.Tuesday | WeekDays.Saturday | WeekDays.Sunday));
            Assert.Equal(string.Empty, StringResourceHelper.MonthName(0));
        }

        [Fact]
        public void LicenceResultGrantsPluginsAndScopesByFeature()
        {
            var plugin = new TestPlugin();
            var target = plugin.GetBatchTargets().Single();
            try
            {
                // Features grant the plugin by its Name, and a scope by the plugin Name, a hyphen
                // and the scope's LicenseName. So EMP is granted and APP is not, and the target's
                // batch inquiry counts as licensed with only EMP granted.
                License.Create(new Belrevex.Licenses.Model.License
                {
                    Valid = true, Customer = "Muster AG", Matchcode = "MUSTER", ExpiriDate = DateTime.Today.AddDays(10),
                    Features = new List<string> { "CoreTestPlugin", "CoreTestPlugin-EMP" },
                });
                Assert.True(License.Valid);
                // The ten days left until expiry appear in the info text.
                Assert.Equal("Lizenz: Muster AG MUSTER - noch 10 Tage gültig!", License.LicenseInfoString);
                Assert.True(License.LicenseForPlugin(plugin));
                Assert.False(License.LicenseForBatchScope(plugin, target.Scopes[0]));
                Assert.True(License.LicenseForBatchScope(plugin, target.Scopes[1]));
                Assert.True(License.LicenseForPluginBatchInquiry(plugin, target));

                // A licence expiring today already counts as invalid.
                License.Create(new Belrevex.Licenses.Model.License { Valid = true, ExpiriDate = DateTime.Today });
                Assert.False(License.Valid);
            }
            finally
            {
                // Licence state is static, so it is reset here even when an assertion fails;
                // Create without a model leaves no valid licence.
                License.Create();
            }
            Assert.False(License.Valid);
            Assert.Equal("Keine gültige Lizenz vorhanden.", License.Matchcode);
        }

        [Fact]
        public void DiagnosticsTraceListsAndTasks()
        {
            var data = TempFolder();
            Directory.CreateDirectory(Path.Combine(data, "EU"));
            File.WriteAllText(Path.Combine(data, "EU", "eu_0001.xml"), "<list>" + ListFile("1", "Max Mustermann") + "</list>");
            var reguvis = new ReguvisConfig { LocalDataBasePath = data };
            reguvis.ListTypes.Add(new SanctionListConfig { ListId = "EU", DisplayName = "EU-Liste", FileNamePrefix = "eu_" });
            // The configuration with the EU list is saved to MainConfig.FilePath, where the
            // diagnostics report finds that list.
            XmlFileTools.SaveXml(new XElement("Configuration", reguvis.ToXml()), MainConfig.FilePath);
            var manager = new TaskManager(new ApplicationContext());
            var task = manager.CreateNewTask();
            task.Name = "CoreTestDiagnostics";
            task.Recurrence = new RecurrenceDaily();
            task.Save();
            var output = new StringWriter();
            var listener = new TextWriterTraceListener(output);
            Trace.Listeners.Add(listener);
            try
            {
                // Run writes its report through Trace, which the listener captures.
                DiagnosticsProvider.Run();
            }
            finally
            {
                Trace.Listeners.Remove(listener);
                manager.DeleteTask(task);
                File.Delete(MainConfig.FilePath);
                Directory.Delete(data, true);
            }
            var text = output.ToString();
            Assert.Contains("Custom: ", text);
            Assert.Contains("Liste: EU-Liste [ID: EU]", text);
            Assert.Contains("Datei [eu_0001.xml] ist gültig.", text);
            Assert.Contains("Auftrag: CoreTestDiagnostics", text);
            Assert.Contains("Zeitplan: Täglich", text);
            // The task has never run, so its last run is reported as unknown.
            Assert.Contains("Letzte Ausführung: unbekannt", text);
            Assert.Contains("Diagnose beendet", text);
        }

        /// <summary>
        /// Each instance gets a new GUID. GetBatchTargets returns the plugin itself and
        /// ExecuteBatchInquiry does nothing, so only the plugin's name, target and scopes are
        /// exercised.
        /// </summary>
        public class TestPlugin : IPlugin, IBatchInquiryTarget
        {
            public string Name => "CoreTestPlugin";
            public Guid PluginGUID { get; } = Guid.NewGuid();
            public IEnumerable<string> AssemblyResolveFolders => new string[0];
            public IEnumerable<IBatchInquiryTarget> GetBatchTargets() => new[] { this };
            public void ExecuteBatchInquiry(IBatchInquiryTarget target, SanctionListInquiry inquiry, string taskName) { }
            public string TargetID => "DB1";
            public string TargetName => "Personal";
            public string Tag => null;
            /// <summary>
            /// Scopes APP and EMP both start disabled.
            /// </summary>
            public List<IBatchInquiryTargetScope> Scopes { get; } = new List<IBatchInquiryTargetScope> { new TestScope("APP"), new TestScope("EMP") };
        }

        public class TestScope : IBatchInquiryTargetScope
        {
            public TestScope(string name) { Name = name; }
            public bool Enabled { get; set; }
            public bool BatchOptOut => false;
            public string Name { get; }
            public string DisplayName => Name;
            public string LicenseName => Name;
            public IBatchInquiryScopeSettings ScopeSettings => null;
            /// <summary>
            /// Clone copies the name and the Enabled flag.
            /// </summary>
            public IBatchInquiryTargetScope Clone() => new TestScope(Name) { Enabled = Enabled };
        }
    }
}
