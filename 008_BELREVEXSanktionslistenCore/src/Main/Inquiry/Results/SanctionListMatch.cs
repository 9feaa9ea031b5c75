/*
 * Holds one hit: which search string and field produced it, its score, and the sanction list entry
 * it matched (list id, entry id, matched name, effective edit date). FindMatches sets the values
 * inside the assembly; only Status has a public setter.
 */
using System;
namespace BELREVEX.Sanktionslisten.Core.Main.Inquiry.Results
{
    public class SanctionListMatch
    {
        #region Properties

        private string _SearchName;
        public string SearchName
        {
            get { return _SearchName; }
            internal set { _SearchName = value; }
        }


        private string _SearchNameField;
        public string SearchNameField
        {
            get { return _SearchNameField; }
            internal set { _SearchNameField = value; }
        }

        /// <summary>
        /// SearchName "ACME Ltd" with field "Company" gives "ACME Ltd (Company)", while a null or
        /// blank field gives just the search name.
        /// </summary>
        public string SearchNameInfo
        {
            get
            {
                if (string.IsNullOrWhiteSpace(this.SearchNameField))
                {
                    return this.SearchName;
                }
                else
                {
                    return this.SearchName + " (" + this.SearchNameField + ")";
                }
            }
        }

        private int _MatchScore;
        public int MatchScore
        {
            get { return _MatchScore; }
            internal set { _MatchScore = value; }
        }

        /// <summary>
        /// Defaults to an empty string, while the other string properties default to null.
        /// </summary>
        private string _ListId = string.Empty;
        public string ListId
        {
            get { return _ListId; }
            internal set { _ListId = value; }
        }

        private string _MainId;
        public string MainId
        {
            get { return _MainId; }
            internal set { _MainId = value; }
        }

        private string _MatchName;
        public string MatchName
        {
            get { return _MatchName; }
            internal set { _MatchName = value; }
        }

        private DateTime _EditDateEffective;
        public System.DateTime EditDateEffective
        {
            get { return _EditDateEffective; }
            internal set { _EditDateEffective = value; }
        }

        /// <summary>
        /// FindMatches does not set this, so it keeps the enum's default value until a caller
        /// changes it.
        /// </summary>
        private MatchStatus _Status;
        public MatchStatus Status
        {
            get { return _Status; }
            set { _Status = value; }
        }

        #endregion
    }
}
