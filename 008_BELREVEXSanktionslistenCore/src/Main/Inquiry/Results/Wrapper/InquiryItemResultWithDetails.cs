/*
 * Wraps an InquiryItemResult for display. Most properties read the wrapped result on every call.
 * The matches are converted once, in the constructor, into detailed matches that look up source,
 * URL and description in the inquiry's loaded lists.
 */
using System;
using System.Collections.Generic;
using System.Linq;

using BELREVEX.Sanktionslisten.Core.Main.SanctionLists;
using BELREVEX.Sanktionslisten.Core.Resources;

namespace BELREVEX.Sanktionslisten.Core.Main.Inquiry.Results.Wrapper
{
    public class InquiryItemResultWithDetails
    {
        private InquiryItemResult _base;

        public string SearchString { get { return _base.SearchString; } }
        public SanctionsListStatus Status { get { return _base.Status; } }
        /// <summary>
        /// Maps the wrapped status to a localized text. Only the possible-matches text depends on
        /// another value, the count of converted matches.
        /// </summary>
        public string StatusString
        {
            get
            {
                switch (_base.Status)
                {
                    case SanctionsListStatus.NoMatches:
                        return StringResources.InquiryItemResultNoMatches;
                    case SanctionsListStatus.PossibleMatches:
                        // The count comes from the converted list, so three matches put 3 into the
                        // possible-matches text.
                        return string.Format(StringResources.InquiryItemResultPossibleMatches, Matches.Count);
                    case SanctionsListStatus.Error:
                        return StringResources.InquiryItemResultError;
                    // Any status not listed above gets the unknown text.
                    default:
                        return StringResources.InquiryItemResultUnknown;
                }
            }
        }
        public DateTime CheckDate { get { return _base.CheckDate; } }
        public TimeSpan Elapsed {get { return _base.Elapsed; } }
        public List<InquiryError> Errors { get { return _base.Errors; } }
        
        private readonly List<SanctionListMatchWithDetails> _Matches;
        public List<SanctionListMatchWithDetails> Matches { get { return _Matches; } }

        public InquiryItemResultWithDetails(InquiryItemResult baseResult, SanctionListInquiry inquiry)
        {
            _base = baseResult;
            // Matches stays null when the base result has no match list. Otherwise it holds one
            // wrapper per match, in the same order.
            if (baseResult.Matches != null)
                _Matches = baseResult.Matches.Select(m => new SanctionListMatchWithDetails(m, inquiry)).ToList();
        }
    }
}
