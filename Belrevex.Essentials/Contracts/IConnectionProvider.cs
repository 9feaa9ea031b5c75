using System.Data;

namespace Belrevex.Essentials.Contracts
{
    /// <summary>
    /// A database that hands out connections; the database extensions open one per call through it.
    /// </summary>
    public interface IConnectionProvider
    {
        /// <summary>A new, opened connection that the caller disposes.</summary>
        IDbConnection CreateConnection();
    }
}
