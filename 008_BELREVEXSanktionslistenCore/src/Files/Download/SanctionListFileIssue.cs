/*
 * Holds one issue about a sanction list file as a priority number and a message text.
 */
using BELREVEX.Sanktionslisten.Core.Resources;
using System;

namespace BELREVEX.Sanktionslisten.Core.Files.Download
{
	public class SanctionListFileIssue
    {
		#region Eigenschaften

		public int Priority { get; set; }

        public String Message { get; set; }

		#endregion

	}
}
