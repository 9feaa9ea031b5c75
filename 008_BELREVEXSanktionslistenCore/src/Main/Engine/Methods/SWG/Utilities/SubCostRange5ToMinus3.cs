/*
 * Scores substituting one character for another: an exact match gives MaxCost 5, two characters
 * that share a group in Coll after lower-casing give 3, and anything else gives MinCost -3. Null
 * words and out-of-range indexes also give MinCost, so a caller can probe past the end of either
 * word without an exception.
 */
using System.Collections.ObjectModel;
using System.Linq;

namespace BELREVEX.Sanktionslisten.Core.Main.Engine.Methods.SWG.Utilities
{
    // ReSharper disable once InconsistentNaming
    public sealed class SubCostRange5ToMinus3 : AbstractSubstitutionCost
    {
		public override double GetCost(string firstWord, int firstWordIndex, string secondWord, int secondWordIndex)
		{
			// Each guard returns the lowest score instead of throwing, so a position outside
			// either word counts as a mismatch.
			if (firstWord == null || secondWord == null)
				return MinCost;
			if ((firstWord.Length <= firstWordIndex) || (firstWordIndex < 0))
				return MinCost;
			if ((secondWord.Length <= secondWordIndex) || (secondWordIndex < 0))
				return MinCost;
			// This test is case-sensitive. 'A' against 'a' fails here, but both then lower-case to
			// "a", which is in Coll[0], so the result is 3 instead of 5.
			if (firstWord[firstWordIndex] == secondWord[secondWordIndex])
				return MaxCost;

			var a = firstWord[firstWordIndex].ToString().ToLowerInvariant();
			var b = secondWord[secondWordIndex].ToString().ToLowerInvariant();

			// Groups overlap ("a" and "o" each appear in two groups), but any group holding both
			// letters returns the same 3. Example: 'c' vs 'k' gives 3, and 'x' vs 'y' finds no
			// group and gives -3.
			for (var i = 0; i < Coll.Length; ++i)
				if (Coll[i].Contains(a) && Coll[i].Contains(b))
					return 3;
			return MinCost;
		}

		public override double MaxCost => 5;
		public override double MinCost => -3;
		public override string ShortDescriptionString => nameof(SubCostRange5ToMinus3);
		// ReSharper disable InconsistentNaming
		private readonly Collection<string>[] Coll = new Collection<string>[7];
		/// <summary>
		/// GetCost tests membership by string equality against a lower-cased single character, so
		/// every entry must be a one-character lowercase string.
		/// </summary>
		public SubCostRange5ToMinus3()
		{
			Coll[0] = new Collection<string>();
			Coll[0].Add("a");
			Coll[0].Add("ä");
			Coll[1] = new Collection<string>();
			Coll[1].Add("c");
			Coll[1].Add("k");
			Coll[2] = new Collection<string>();
			Coll[2].Add("o");
			Coll[2].Add("ö");
			Coll[3] = new Collection<string>();
			Coll[3].Add("s");
			Coll[3].Add("z");
			Coll[4] = new Collection<string>();
			Coll[4].Add("u");
			Coll[4].Add("ü");
			Coll[4].Add("v");
			Coll[5] = new Collection<string>();
			Coll[5].Add("a");
			Coll[5].Add("e");
			Coll[5].Add("i");
			Coll[5].Add("o");
			Coll[5].Add("u");
			Coll[6] = new Collection<string>();
			Coll[6].Add("m");
			Coll[6].Add("n");
		}
		// ReSharper restore InconsistentNaming
	}
}
