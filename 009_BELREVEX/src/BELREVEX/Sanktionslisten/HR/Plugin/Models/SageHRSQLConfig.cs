using Belrevex.HR.Core.Models;

namespace BELREVEX.Sanktionslisten.HR.Plugin.Models
{
    /// <summary>
    /// The SQL Server connection of the "PriteBex" database, where the HR screening keeps its runs,
    /// matches and archive; edited in the PriteBexConnectionControl.
    /// </summary>
    public class SageHRSQLConfig
    {
        /// <summary>
        /// Name of the database on the server.
        /// </summary>
        public const string DatabaseName = "PriteBex";

        /// <summary>
        /// Port of the server; 0 or less uses the server's default.
        /// </summary>
        public int SagePort { get; set; }

        /// <summary>
        /// Server name or address, with the instance if any.
        /// </summary>
        public string SageServerName { get; set; }

        public string SageUser { get; set; }

        /// <summary>
        /// The password in plain text, as the editor shows it.
        /// </summary>
        public string SagePassword { get; set; }

        /// <summary>
        /// Caption of the button that checks the connection.
        /// </summary>
        public string Verify => "Verbindung prüfen";

        public DBFramework CreateDbFramework()
        {
            var server = this.SagePort > 0 ? $"{this.SageServerName},{this.SagePort}" : this.SageServerName;
            return new DBFramework(server, this.SageUser, this.SagePassword ?? string.Empty, DatabaseName);
        }
    }
}
