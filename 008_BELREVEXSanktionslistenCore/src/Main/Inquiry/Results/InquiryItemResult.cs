/*
 * Collects the outcome of one inquiry: matches from all checked lists, errors caught per list, and
 * the check and elapsed times, with Status derived from these on every read.
 */
using System;
using System.Collections.Generic;

namespace BELREVEX.Sanktionslisten.Core.Main.Inquiry.Results
{
    public class InquiryItemResult
    {
        #region Properties

        private List<SanctionListMatch> _Matches;
        public List<SanctionListMatch> Matches
        {
            get { return _Matches; }
            private set { _Matches = value; }
        }

        private string _SearchString;

        public string SearchString
        {
            get { return _SearchString; }
            internal set { _SearchString = value; }
        }

        /// <summary>
        /// Errors take precedence, so the status is Error if any list failed, even when other lists
        /// produced matches. Matches stays null until the first AddMatches call, hence the null
        /// checks.
        /// </summary>
        public SanctionsListStatus Status
        {
            get
            {
                if (Errors?.Count > 0)
                {
                    return SanctionsListStatus.Error;
                }
                else if (Matches?.Count > 0)
                {
                    return SanctionsListStatus.PossibleMatches;
                }
                return SanctionsListStatus.NoMatches;
            }
        }



        private DateTime _CheckDate;
        public System.DateTime CheckDate
        {
            get { return _CheckDate; }
            internal set { _CheckDate = value; }
        }

        private TimeSpan _Elapsed;
        public System.TimeSpan Elapsed
        {
            get { return _Elapsed; }
            internal set { _Elapsed = value; }
        }

        private readonly List<InquiryError> _Errors;
        public List<InquiryError> Errors
        {
            get { return _Errors; }
        }
        #endregion

        #region Constructor
        public InquiryItemResult()
        {
            _Errors = new List<InquiryError>();
        }
        #endregion

        #region Methods
        /// <summary>
        /// Creates the list on first use, appends the new matches and re-sorts the whole list by
        /// MatchScore descending. For example, a score of 95 comes before 80 regardless of which
        /// list or part produced it.
        /// </summary>
        public void AddMatches(IEnumerable<SanctionListMatch> matches)
        {
            if (this.Matches == null)
            {
                this.Matches = new List<SanctionListMatch>();
            }
            this.Matches.AddRange(matches);

            this.Matches.Sort((m1, m2) => m2.MatchScore.CompareTo(m1.MatchScore));
        }
        #endregion
    }
}
