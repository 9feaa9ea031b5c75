namespace BELREVEX.Sanktionslisten.Core.Main.Engine
{
    /// <summary>
    /// One word of a ComparableString and its weight (word length and common-word factors).
    /// </summary>
    internal class ComparableWord
    {
        internal string Text { get; }
        internal double Weight { get; }

        internal ComparableWord(string text, double weight)
        {
            Text = text;
            Weight = weight;
        }
    }
}
