/*
 * Holds one name of a listed entity. ParseNameEntry fills the ID, date and original name but
 * leaves ComparableName unset.
 */
using BELREVEX.Sanktionslisten.Core.Main.Engine;

namespace BELREVEX.Sanktionslisten.Core.Main.SanctionLists
{
    public class SanctionListEntityNameEntry
    {
		public string NameID { get; internal set; }
		public System.DateTime EditDate { get; internal set; }
		public string OriginalName { get; internal set; }
		public ComparableString ComparableName { get; internal set; }

		internal SanctionListEntityNameEntry()
		{
		}
	}
}
