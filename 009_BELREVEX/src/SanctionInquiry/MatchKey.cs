namespace SanctionInquiry
{
    /// <summary>
    /// The entity a match points to; equal when main id and list id are equal, so Distinct keeps
    /// one key per matched entity.
    /// </summary>
    internal sealed record MatchKey<TMainId, TListId>(TMainId MainId, TListId ListId);
}
