namespace BELREVEX.Sanktionslisten.Core.Main.Inquiry.Results
{
    /// <summary>
    /// Outcome of an inquiry item, stored as its number (-1 error, 0 no matches, 1 matches).
    /// </summary>
    public enum SanctionsListStatus
    {
        Error = -1,
        NoMatches = 0,
        NoMatch = NoMatches,
        NoSearchRequest = NoMatches,
        PossibleMatches = 1
    }
}
