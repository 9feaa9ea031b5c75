/*
 * Describes one search request: a matchcode that labels it, a list of parts that each carry a
 * search string, an optional field name and a priority, and a result object created with the item.
 * SanctionListInquiry.Check first computes each part's comparable name, then matches the parts in
 * ascending priority and writes matches, errors and timing into Result.
 */
using BELREVEX.Sanktionslisten.Core.Main.Inquiry.Results;
using BELREVEX.Sanktionslisten.Core.Main.Engine;
using System.Collections.Generic;

namespace BELREVEX.Sanktionslisten.Core.Main.Inquiry
{
    public class InquiryItem
    {
        #region Properties

        private string _Matchcode;
        /// <summary>
        /// Setting the matchcode also copies it into Result.SearchString, so the result names the
        /// request it belongs to.
        /// </summary>
        public string Matchcode
        {
            get { return _Matchcode; }
            set 
            { 
                _Matchcode = value; 
                this.Result.SearchString = _Matchcode; 
            }
        }

        private readonly List<InquiryItemPart> _Parts;
        public List<InquiryItemPart> Parts 
        {
            get { return _Parts; } 
        }

        private readonly InquiryItemResult _Result;
        public InquiryItemResult Result
        {
            get { return _Result; }
        }
        #endregion

        #region Constructor        
        public InquiryItem()
        {
            _Parts = new List<InquiryItemPart>();
            _Result = new InquiryItemResult();
        }
        #endregion

        #region Methods
        /// <summary>
        /// Leaves PartName null and Priority 0, so matches from this part show only the search
        /// string in SearchNameInfo.
        /// </summary>
        public void AddPart(string value)
        {
            this.Parts.Add(new InquiryItemPart { SearchString = value });
        }

        public void AddPart(string value, string fieldname, int priority)
        {
            this.Parts.Add(new InquiryItemPart { SearchString = value, PartName = fieldname, Priority = priority });
        }

        /// <summary>
        /// Builds an item whose matchcode and only part are both the input string.
        /// </summary>
        public static InquiryItem CreateSimple(string input)
        {
            InquiryItem inquiry = new InquiryItem { Matchcode = input };
            inquiry.AddPart(input);
            return inquiry;
        }
        #endregion
    }

    public class InquiryItemPart
    {
        #region Properties

        private string _PartName;

        public string PartName
        {
            get { return _PartName; }
            set { _PartName = value; }
        }

        private string _SearchString;

        public string SearchString
        {
            get { return _SearchString; }
            set { _SearchString = value; }
        }

        private int _Priority;

        public int Priority
        {
            get { return _Priority; }
            set { _Priority = value; }
        }


        /// <summary>
        /// Stays null until Check sets it through SetComparableName, and FindMatches reads it for
        /// scoring.
        /// </summary>
        private ComparableString _comparableName;
        #endregion

        #region Methods
        internal ComparableString GetComparableName()
        {
            return _comparableName;
        }

        internal void SetComparableName(ComparableString value)
        {
            _comparableName = value;
        }
        #endregion
    }
}
