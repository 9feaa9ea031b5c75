namespace BELREVEX.Sanktionslisten.Core.Main.Inquiry.Results
{
    /// <summary>
    /// Decision on a match, stored as its number; a new match is undecided (0).
    /// </summary>
    public enum MatchStatus
    {
        NOTMATCH = -1,
        UNKNOWN = 0,
        MATCH = 1
    }
}
