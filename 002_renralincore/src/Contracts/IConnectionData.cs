using Belrevex.Essentials.Contracts;

namespace renralin.core.Contracts
{
    /// <summary>
    /// A database of the framework; CreateConnection (from IConnectionProvider) returns a new, opened
    /// connection, and the Belrevex.Essentials database extensions work on it.
    /// </summary>
    public interface IConnectionData : IConnectionProvider
    {
    }
}
