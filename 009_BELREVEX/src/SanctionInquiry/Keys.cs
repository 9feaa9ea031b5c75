namespace SanctionInquiry
{
    /// <summary>
    /// A sanction-list entity together with the id of the list it comes from.
    /// </summary>
    internal sealed class EntityPair<TListId, TEntity>
    {
        public EntityPair(TListId listId, TEntity entity)
        {
            this.ListId = listId;
            this.Entity = entity;
        }

        public TListId ListId { get; }

        public TEntity Entity { get; }
    }

    /// <summary>
    /// The entity a match points to; equal when main id and list id are equal, so Distinct keeps
    /// one key per matched entity.
    /// </summary>
    internal sealed record MatchKey<TMainId, TListId>(TMainId MainId, TListId ListId);

    /// <summary>
    /// The key on which list entities and matches are joined; equal when list id and main id are
    /// equal.
    /// </summary>
    internal sealed record ListEntityKey<TListId, TMainId>(TListId ListId, TMainId MainId);
}

namespace System.Runtime.CompilerServices
{
    /// <summary>
    /// Lets the compiler build records for .NET Framework, which lacks this type.
    /// </summary>
    internal static class IsExternalInit
    {
    }
}
