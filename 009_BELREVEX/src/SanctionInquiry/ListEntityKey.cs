namespace SanctionInquiry
{
    /// <summary>
    /// The key on which list entities and matches are joined; equal when list id and main id are
    /// equal.
    /// </summary>
    internal sealed record ListEntityKey<TListId, TMainId>(TListId ListId, TMainId MainId);
}
