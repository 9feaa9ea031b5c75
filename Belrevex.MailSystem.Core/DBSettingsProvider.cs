/*
 * Reads the mail settings from a database, one row per setting. Load fills a new
 * SimpleSettingsProvider by running QuerySelect through ReadValue once for each of that class's
 * public properties. Along the way it decrypts password and secret values and converts each text
 * to the property's type. Load opens the connection if it is closed, and closes it again only if
 * Load was the one that opened it.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Globalization;
using Belrevex.MailSystem.Core.Contracts;

namespace Belrevex.MailSystem.Core.Provider
{
    /// <summary>
    /// Mail settings stored in a database table: each setting is one row, found by QuerySelect
    /// with the parameter @Key (the setting's name, or the key that Mapping gives for it).
    /// Passwords are stored encrypted through CryptoProvider.
    /// </summary>
    public class DBSettingsProvider : SimpleSettingsProvider
    {
        private readonly IDbConnection connection;

        public DBSettingsProvider(IDbConnection connection) { this.connection = connection; }

        public string QueryInsert { get; set; }
        public string QueryUpdate { get; set; }
        public string QuerySelect { get; set; }
        public Dictionary<string, string> Mapping { get; } = new Dictionary<string, string>();
        public ICrypoProvider CryptoProvider { get; set; }

        public override ISettingsProvider Load()
        {
            var result = new SimpleSettingsProvider();
            // Remembers whether Load opened the connection, so a connection that the caller opened
            // stays open afterwards.
            bool close = connection.State != ConnectionState.Open;
            if (close) connection.Open();
            try
            {
                foreach (var property in typeof(SimpleSettingsProvider).GetProperties())
                {
                    // Mapping["SMTPServer"] = "MailHost" makes ReadValue look up @Key = MailHost;
                    // unmapped properties use their own name.
                    var key = Mapping.TryGetValue(property.Name, out var mapped) ? mapped : property.Name;
                    var value = ReadValue(key);
                    // A missing, NULL or empty value leaves the new object's default, such as
                    // SMTPActive true or port 25.
                    if (string.IsNullOrEmpty(value)) continue;
                    if (CryptoProvider != null && (property.Name.EndsWith("Password") || property.Name.EndsWith("Secret")))
                        value = CryptoProvider.Decrypt(value);
                    // The invariant-culture converter turns "587" into SMTPPort 587; a text it
                    // rejects throws, and the finally block still closes the connection.
                    property.SetValue(result, TypeDescriptor.GetConverter(property.PropertyType).ConvertFromString(null, CultureInfo.InvariantCulture, value));
                }
            }
            finally
            {
                if (close) connection.Close();
            }
            return result;
        }

        private string ReadValue(string key)
        {
            using (var command = connection.CreateCommand())
            {
                command.CommandText = QuerySelect;
                var parameter = command.CreateParameter();
                parameter.ParameterName = "@Key";
                parameter.Value = key;
                command.Parameters.Add(parameter);
                var value = command.ExecuteScalar();
                return value == null || value == DBNull.Value ? null : Convert.ToString(value, CultureInfo.InvariantCulture);
            }
        }
    }
}
