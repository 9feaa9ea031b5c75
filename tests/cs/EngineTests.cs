/*
 * Tests the sanction-list name matching through SanctionListInquiry. Each test writes a small list
 * file, builds an inquiry over it and checks names. The cases cover scores, spelling variants,
 * synonyms, company forms and common words, as well as sorting, errors in one list and sessions
 * over several items.
 */
using BELREVEX.Sanktionslisten.Core.Config;
using BELREVEX.Sanktionslisten.Core.Config.Reguvis;
using BELREVEX.Sanktionslisten.Core.Main.Inquiry;
using BELREVEX.Sanktionslisten.Core.Main.Inquiry.Results;
using System;
using System.IO;
using System.Linq;
using Xunit;

namespace tests.cs
{
    /// <summary>
    /// The name-matching engine through SanctionListInquiry, over a list file made by each test.
    /// </summary>
    public class EngineTests
    {
        /// <summary>
        /// An inquiry over one list "EU" whose entities have the ids 1, 2, ... and the names given
        /// (several names of one entity separated by '|'), with the default settings changed by setup.
        /// </summary>
        private static SanctionListInquiry Inquiry(Action<MainConfig> setup, params string[] entities)
        {
            // Writes one file eu_0001.xml into an EU folder under a temp path, matching the list's
            // id and file prefix, then builds the inquiry.
            var config = new MainConfig();
            config.Reguvis.LocalDataBasePath = SanctionListCoreTests.TempFolder();
            // JournalLinkOnlyWithABaseUrl expects this base URL in each entity's journal link.
            config.Reguvis.JournalBaseURL = "https://journal.example/search";
            config.Reguvis.ListTypes.Add(new SanctionListConfig { ListId = "EU", FileNamePrefix = "eu_" });
            setup?.Invoke(config);
            // Takes ListFile's XML for one entity with id i+1, cuts it before its first name
            // element and appends one name element per '|'-separated name, with ids such as "1-0"
            // and "1-1".
            var entityXml = entities.Select((names, i) =>
            {
                var single = SanctionListCoreTests.ListFile((i + 1).ToString(), "");
                var nameXml = names.Split('|').Select((n, j) =>
                    $"<sanctionEntityName id=\"{i + 1}-{j}\" dateofissue=\"05.02.2024\"><wholename1c>{n}</wholename1c></sanctionEntityName>");
                return single.Substring(0, single.IndexOf("<sanctionEntityName ")) + string.Concat(nameXml) + "</sanctionEntity>";
            });
            var folder = Directory.CreateDirectory(Path.Combine(config.Reguvis.LocalDataBasePath, "EU")).FullName;
            File.WriteAllText(Path.Combine(folder, "eu_0001.xml"), "<list>" + string.Concat(entityXml) + "</list>");
            try
            {
                return new SanctionListInquiry(config);
            }
            finally
            {
                // The folder is deleted as soon as the constructor returns, so the inquiry must
                // read its lists while being built.
                Directory.Delete(config.Reguvis.LocalDataBasePath, true);
            }
        }

        private static InquiryItemResult Check(SanctionListInquiry inquiry, string name)
        {
            // Check fills in the item's result, which is returned.
            var item = InquiryItem.CreateSimple(name);
            inquiry.Check(item);
            return item.Result;
        }

        [Fact]
        public void ExactNameScoresHundred()
        {
            var result = Check(Inquiry(null, "Carl Schmidt", "Hans Müller"), "Hans Müller");

            Assert.Equal(SanctionsListStatus.PossibleMatches, result.Status);
            var match = Assert.Single(result.Matches);
            // MainId is the entity's id as text, so "2" is the second name given, scored 100.
            Assert.Equal(new object[] { "EU", "2", "Hans Müller", 100 }, new object[] { match.ListId, match.MainId, match.MatchName, match.MatchScore });
        }

        [Fact]
        public void JournalLinkOnlyWithABaseUrl()
        {
            // The link is the base URL plus "?reguvis_nr=" and the number from the entity's
            // header, here R-1. With an empty base URL there is no link.
            Assert.Equal("https://journal.example/search?reguvis_nr=R-1", Inquiry(null, "Hans Müller").SanctionLists[0].Entities[0].Header.JournalUrl);
            Assert.Null(Inquiry(c => c.Reguvis.JournalBaseURL = "", "Hans Müller").SanctionLists[0].Entities[0].Header.JournalUrl);
        }

        [Fact]
        public void UnrelatedNameHasNoMatches()
        {
            var result = Check(Inquiry(null, "Hans Müller", "Carl Schmidt"), "Ivan Petrov");

            Assert.Equal(SanctionsListStatus.NoMatches, result.Status);
            // Without matches the list is null, not empty.
            Assert.Null(result.Matches);
        }

        [Fact]
        public void SpellingVariantsAndWordOrderStillMatch()
        {
            var inquiry = Inquiry(null, "Hans Müller", "Carl Schmidt", "Hassan Ali");
            // Umlaut, spelling and doubled-letter variants each find the right entity with a score
            // from 70 to 99.
            foreach (var (search, id) in new[] { ("Hans Muller", "1"), ("Karl Schmidt", "2"), ("Hasan Ali", "3") })
            {
                var match = Assert.Single(Check(inquiry, search).Matches);
                Assert.Equal(id, match.MainId);
                Assert.InRange(match.MatchScore, 70, 99);
            }
            // Order and separators do not count, nor does a single letter.
            Assert.Equal(100, Assert.Single(Check(inquiry, "Müller, Hans J.").Matches).MatchScore);
        }

        [Fact]
        public void SynonymAndReplacedCompanyFormMatchExactly()
        {
            // A configured synonym pair lets "Muhammad" match "Mohammed" exactly.
            var inquiry = Inquiry(c => c.Inquiry.SynonymWords.Add("Mohammed", "Muhammad"), "Mohammed Rahimi", "Novak SRO");

            Assert.Equal(100, Assert.Single(Check(inquiry, "Muhammad Rahimi").Matches).MatchScore);
            // "s.r.o." is expected to score 100 against "SRO".
            Assert.Equal(100, Assert.Single(Check(inquiry, "Novak s.r.o.").Matches).MatchScore);
        }

        [Fact]
        public void CommonWordsWeighLess()
        {
            // A required percentage of 1 lets even weak scores through, so both runs report a
            // match to compare.
            Action<MainConfig> anyScore = c => c.Inquiry.RequiredMatchPercentage = 1;
            var weighted = Check(Inquiry(anyScore, "Omega GmbH"), "Alpha GmbH").Matches[0].MatchScore;
            var unweighted = Check(Inquiry(c => { anyScore(c); c.Inquiry.CommonWords.Words.Clear(); }, "Omega GmbH"), "Alpha GmbH").Matches[0].MatchScore;

            // With the common-word list cleared, "GmbH" counts fully and the score must rise by
            // more than 20 points.
            Assert.True(weighted + 20 < unweighted, $"{weighted} / {unweighted}");
        }

        [Fact]
        public void SeveralNamesOfOneEntityGiveOneMatchWithTheBestScore()
        {
            // The entity gives one match, reporting the name that scored best.
            var match = Assert.Single(Check(Inquiry(null, "Hans Muller|Hans Müller|Johann Müller"), "Hans Müller").Matches);

            Assert.Equal(new object[] { "1", "Hans Müller", 100 }, new object[] { match.MainId, match.MatchName, match.MatchScore });
        }

        [Fact]
        public void MatchesAreSortedBestFirst()
        {
            var matches = Check(Inquiry(null, "Hans Mueller", "Hans Muller", "Hans Müller"), "Hans Müller").Matches;

            Assert.Equal(new[] { "3", "2", "1" }, matches.Select(m => m.MainId));
            Assert.True(matches[0].MatchScore > matches[1].MatchScore && matches[1].MatchScore > matches[2].MatchScore);
        }

        [Fact]
        public void FailingListGivesErrorAndTheOtherListsStillMatch()
        {
            var inquiry = Inquiry(null, "Hans Müller");
            // A null list put first makes that list fail. The result is Error with one error
            // entry, and the real list still reports its match.
            inquiry.SanctionLists.Insert(0, null);

            var result = Check(inquiry, "Hans Müller");

            Assert.Equal(SanctionsListStatus.Error, result.Status);
            Assert.Single(result.Errors);
            Assert.Equal("1", Assert.Single(result.Matches).MainId);
        }

        [Fact]
        public void SessionChecksEveryItem()
        {
            var session = new SanctionListInquirySession(InquiryStartType.Manual, Inquiry(null, "Hans Müller"));
            session.AddSimpleItems(new[] { "Hans Müller", "Ivan Petrov" });

            session.Execute();

            // Results come in the order the items were added, one per item.
            Assert.Equal(new[] { SanctionsListStatus.PossibleMatches, SanctionsListStatus.NoMatches }, session.Results.Select(r => r.Status).ToArray());
            Assert.True(session.StartDate <= session.EndDate);
        }
    }
}
