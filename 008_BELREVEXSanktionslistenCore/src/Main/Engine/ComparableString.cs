using System.Collections.Generic;
using System.Linq;

namespace BELREVEX.Sanktionslisten.Core.Main.Engine
{
    /// <summary>
    /// A name prepared for matching: its words after lower-casing, replacements and synonyms, each
    /// with the weight it carries in the score. Only StringComparer.CreateComparableString builds it.
    /// </summary>
    public class ComparableString
    {
        internal List<ComparableWord> Words { get; }

        /// <summary>
        /// Sum of the word weights; 0 when the name has no word that counts.
        /// </summary>
        internal double TotalWeight { get; }

        internal ComparableString(List<ComparableWord> words)
        {
            Words = words;
            TotalWeight = words.Sum(w => w.Weight);
        }
    }
}
