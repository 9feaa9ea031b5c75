/*
 * Loads the enabled sanction lists once at construction. It precomputes a comparable form of every
 * listed name and, where configured, a journal link per entry. Check then scores each inquiry part
 * against every listed name and keeps, per entry, the best score that reaches the threshold. The
 * same comparer builds comparable strings and computes scores.
 */
using BELREVEX.Sanktionslisten.Core.Config;
using BELREVEX.Sanktionslisten.Core.Config.Reguvis;
using BELREVEX.Sanktionslisten.Core.Files;
using BELREVEX.Sanktionslisten.Core.Main.Engine;
using BELREVEX.Sanktionslisten.Core.Main.Inquiry.Results;
using BELREVEX.Sanktionslisten.Core.Main.SanctionLists;
using MoreLinq;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;

namespace BELREVEX.Sanktionslisten.Core.Main.Inquiry
{
    public class SanctionListInquiry
    {
        #region Properties

        private int _RequiredMatchPercentage;

        public int RequiredMatchPercentage
        {
            get { return _RequiredMatchPercentage; }
            // The derived decimal goes to CalculateMatch, while the integer is the cutoff for
            // MatchScore. For example, 80 gives (160 - 100) / 100 = 0.6, and 40 gives a negative
            // value that is clamped to 0.
            set
            {
                _RequiredMatchPercentage = value;
                _RequiredMatchPercentageNumber = ((2 * _RequiredMatchPercentage) - 100) / 100M;
                if (_RequiredMatchPercentageNumber < 0M)
                {
                    _RequiredMatchPercentageNumber = 0M;
                }
            }
        }

        #endregion

        #region Members

        private decimal _RequiredMatchPercentageNumber;

        private List<SanctionList> _SanctionLists;
        public List<SanctionList> SanctionLists
        {
            get { return _SanctionLists; }
            private set { _SanctionLists = value; }
        }

        private StringComparer _comparer;

        #endregion

        #region Constructor

        public SanctionListInquiry(MainConfig config)
        {
            RequiredMatchPercentage = config.Inquiry.RequiredMatchPercentage;
            // The comparer must exist before LoadSanctionList runs, because loading computes
            // comparable names with it.
            _comparer = new StringComparer(config.Inquiry);

            SanctionLists = this.LoadSanctionList(config.Reguvis);
        }

        private List<SanctionList> LoadSanctionList(ReguvisConfig c)
        {
            var result = new List<SanctionList>();

            foreach (var e in c.ListTypes.Where(l => l.Enabled))
            {
                result.Add(SanctionListFileProvider.LoadFromFile(c, e));
            }
            
            // Entries with an empty or whitespace Source, and all entries without a JournalBaseURL, get no JournalUrl.
            var slEntries = result.SelectMany(sl => sl.Entities).Where(e => !string.IsNullOrWhiteSpace(c.JournalBaseURL) && !string.IsNullOrWhiteSpace(e.Header.Source));
            foreach (var slEntry in slEntries)
            {
                slEntry.Header.JournalUrl = CreateJournalLink(c.JournalBaseURL, slEntry.Header.Source);
            }

            // Computing comparable names once here spares FindMatches from recomputing them for
            // every inquiry.
            var nameEntries = result.SelectMany(sl => sl.Entities).SelectMany(e => e.Names);
            foreach (var p in nameEntries)
            {
                p.ComparableName = _comparer.CreateComparableString(p.OriginalName);
            }

            return result;
        }
        #endregion

        #region Check

        /// <summary>
        /// Check neither clears earlier matches nor errors, so running it twice on the same item
        /// adds the hits again.
        /// </summary>
        public void Check(InquiryItem search)
        {            
            // Parts need comparable names before FindMatches reads them. This step is not counted
            // in Elapsed, because the stopwatch starts afterwards.
            search.Parts.ForEach(s => s.SetComparableName(_comparer.CreateComparableString(s.SearchString)));

            Stopwatch stopwatch = Stopwatch.StartNew();

            foreach (var sanctionList in SanctionLists)
            {
                // A failure in one list becomes an InquiryError and the loop continues. Matches
                // already found in that list are dropped, because AddMatches runs only after all
                // parts finish.
                try
                {
                    var matches = new List<SanctionListMatch>();

                    // All parts add to one list, so an entry matched by two parts appears once per
                    // part.
                    foreach (var part in search.Parts.OrderBy(s => s.Priority))
                    {
                        FindMatches(part, sanctionList, matches);
                    }

                    if (matches.Any())
                    {
                        search.Result.AddMatches(matches);
                    }
                }
                catch (Exception ex)
                {
                    search.Result.Errors.Add(new InquiryError(ex));
                }
            }

            search.Result.CheckDate = DateTime.Now;
            search.Result.Elapsed = stopwatch.Elapsed;
        }

        internal void FindMatches(InquiryItemPart part, SanctionList sanctionList, List<SanctionListMatch> matches)
        {
            var searchName = part.GetComparableName();
            var pairs = from e in sanctionList.Entities
                        from i in e.Names
                        select new
                        {
                            MainId = e.MainId,
                            EditDateEffective = e.EditDateEffective,
                            OriginalName = i.OriginalName,
                            ComparableName = i.ComparableName,
                            MatchScore = _comparer.CalculateMatch(searchName, i.ComparableName, _RequiredMatchPercentageNumber)
                        };
            // Scores are computed lazily when the foreach enumerates this query. Per MainId, MaxBy
            // returns all names tied for the top score and FirstOrDefault keeps the first. For
            // example, names scoring 85, 92 and 92 yield one match with 92.
            var matchingPairs = from p in pairs
                                where p.MatchScore >= this.RequiredMatchPercentage
                                group p by p.MainId into g
                                select g.MaxBy(m => m.MatchScore).FirstOrDefault();

            foreach (var m in matchingPairs)
            {
                matches.Add(new SanctionListMatch
                {
                    SearchNameField = part.PartName,
                    SearchName = part.SearchString,
                    MatchScore = m.MatchScore,
                    ListId = sanctionList.ListId,
                    MainId = m.MainId,
                    MatchName = m.OriginalName,
                    EditDateEffective = m.EditDateEffective,
                });
            }
        }
        #endregion

        private string CreateJournalLink(string baseUrl, string reguvisNumber)
        {            
            // The query replaces any query already in baseUrl, and an invalid base URL makes
            // UriBuilder throw UriFormatException.
            var builder = new UriBuilder(baseUrl) { Query = "reguvis_nr=" + reguvisNumber };
            return builder.Uri.ToString();
        }
    }
}
