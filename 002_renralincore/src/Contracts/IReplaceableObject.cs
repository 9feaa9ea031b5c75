namespace renralin.core.Contracts
{
    /// <summary>
    /// Marks a service of the framework that IFramework.ReplaceInstance may swap.
    /// </summary>
    public interface IReplaceableObject
    {
    }
}
