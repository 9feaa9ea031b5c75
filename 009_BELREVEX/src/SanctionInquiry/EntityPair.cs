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
}
