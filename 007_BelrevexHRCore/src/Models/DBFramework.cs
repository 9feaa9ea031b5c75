/*
 * Holds a SQL Server login (server, user, database and password) as a settable object that
 * XmlSerializer can round-trip, keeping the password only in its transformed Password form.
 * Callers work with plain text through PasswordResolved, which runs the crypto extension methods
 * on each access. The object converts implicitly to a SqlConnectionStringBuilder, and ToString
 * builds on that conversion, so both carry the resolved password rather than the stored one.
 */
using System.Collections.Generic;
using System.Xml.Serialization;
using Belrevex.Essentials.crypto;
using System.Data.SqlClient;

namespace Belrevex.HR.Core.Models
{
    /// <summary>
    /// Datenbankeinstellung
    /// </summary>
    public class DBFramework
    {

        /// <summary>
        /// The parameterless constructor lets XmlSerializer create the object before it fills the
        /// public properties.
        /// </summary>
        public DBFramework() { }

        /// <summary>
        /// Initialisiert eine Datenbankeinstellung
        /// </summary>
        /// <param name="server">Servername oder IP-Adresse zum Datenbankserver</param>
        /// <param name="user">Benutzer-Id</param>
        /// <param name="password">Unverschlüsseltes Passwort</param>
        /// <param name="database">Name der Datenbank</param>
        public DBFramework(string server, string user, string password, string database)
        {
            this.Server = server;
            this.User = user;
            // Assigning through PasswordResolved runs EncryptString in its setter, so the Password
            // property ends up holding the transformed value, not the argument.
            this.PasswordResolved = password;
            this.Database = database;
        }

        #region Public Props

        /// <summary>
        /// Servername oder IP-Adresse zum Datenbankserver
        /// </summary>
        public string Server
        {
            get;
            set;
        }

        /// <summary>
        /// Benutzer-Id
        /// </summary>
        public string User
        {
            get;
            set;
        }

        /// <summary>
        /// Verschlüsseltes Passwort
        /// </summary>
        public string Password
        {
            // This is the form that XML serialization writes; PasswordResolved reads it back
            // through DecryptString.
            get;
            set;
        }

        /// <summary>
        /// Das entschlüsselle Password
        /// </summary>
        [XmlIgnore]
        public string PasswordResolved
        {
            // Marked XmlIgnore, so only Password is serialized; the getter decrypts on every read
            // with no caching, so a changed Password shows up at once.
            get
            {
                return this.Password.DecryptString();
            }
            set
            {
                this.Password = value.EncryptString();
            }
        }

        /// <summary>
        /// Name der Datenbank
        /// </summary>
        public string Database
        {
            get;
            set;
        }

        #endregion

        #region Overrides

        /// <summary>
        /// Compares the stored Password strings rather than the resolved ones; string == is ordinal
        /// and case-sensitive, so a Server of "DB1" and one of "db1" make the objects unequal.
        /// </summary>
        public override bool Equals(object obj)
        {
            DBFramework settings = obj as DBFramework;
            return settings != null &&
                   Server == settings.Server &&
                   User == settings.User &&
                   Password == settings.Password &&
                   Database == settings.Database ;
        }

        public override int GetHashCode()
        {
            // Folds in the same four fields that Equals compares, so equal objects hash equally;
            // EqualityComparer returns 0 for a null string instead of throwing.
            var hashCode = -1497379116;
            hashCode = hashCode * -1521134295 + EqualityComparer<string>.Default.GetHashCode(Server);
            hashCode = hashCode * -1521134295 + EqualityComparer<string>.Default.GetHashCode(User);
            hashCode = hashCode * -1521134295 + EqualityComparer<string>.Default.GetHashCode(Password);
            hashCode = hashCode * -1521134295 + EqualityComparer<string>.Default.GetHashCode(Database);
            return hashCode;
        }

        /// <summary>
        /// in ConnectionsString umwandeln
        /// </summary>
        /// <returns></returns>
        public static implicit operator SqlConnectionStringBuilder(DBFramework framework)
        {
            // The builder receives the decrypted password, so any connection string produced from
            // it contains that value.
            return new SqlConnectionStringBuilder()
            {
                DataSource = framework.Server,
                InitialCatalog = framework.Database,
                UserID = framework.User,
                Password = framework.PasswordResolved
            };
        }

        /// <summary>
        /// in ConnectionsString umwandeln
        /// </summary>
        /// <returns></returns>
        public override string ToString()
        {
            // The cast calls the implicit operator above, so the string has Data Source, Initial
            // Catalog, User ID and Password entries.
            return ((SqlConnectionStringBuilder)this).ConnectionString;
        }
        #endregion
    }
}
