/*
 * Builds one cached framework object from the host's global user and database data, and lets
 * callers swap its user or application provider later. CreateRenralinFramework fills the instance
 * once. The application connection and a second fixed connection come straight from the global
 * settings. The remaining databases are then scanned for one whose setup table marks it as the
 * global template. Later calls return the same instance, so a ReplaceInstance change is seen by
 * every caller that got it from there.
 */
using System;
using System.Linq;
using System.Reflection;

using Belrevex.Essentials;

using renralin.core.Contracts;

namespace renralin.core.Models
{
    /// <summary>
    /// Holds the current user, the known connections and the providers for plugins; one shared
    /// instance is built by CreateRenralinFramework.
    /// </summary>
    public class Framework : IFramework
    {
        /// <summary>
        /// This field is set before the properties are filled, and it is never reset. A second call
        /// therefore returns the existing object without reading the global data again, even if
        /// that data has changed.
        /// </summary>
        private static Framework _abxFramework = null;
        public static Framework CreateRenralinFramework()
        {
            if (_abxFramework != null)
                return _abxFramework;

            _abxFramework = new Framework();
            _abxFramework.User = new UserData(renralin.framework.mdlGlobalFramework.goUserData);

            var dbData = renralin.framework.mdlGlobalFramework.goData;
            if (dbData.oAppData != null)
                _abxFramework.ApplicationConnection = new ConnectionData(dbData.oAppData.sConnectionString);

            if (dbData.oOLData != null)
                _abxFramework.Sage100Connection = new ConnectionData(dbData.oOLData.sConnectionString);

            // Only databases that are neither the application connection nor the second fixed
            // connection can become the global connection. The Equals checks below skip those two.
            if (dbData.oDatabases != null && dbData.oDatabases.Count > 0)
            {
                foreach (var db in dbData.oDatabases)
                {
                    var connection = new ConnectionData(db.Value.sConnectionString);
                    if (_abxFramework.ApplicationConnection != null && _abxFramework.ApplicationConnection.Equals(connection))
                        continue;

                    if (_abxFramework.Sage100Connection != null && _abxFramework.Sage100Connection.Equals(connection))
                        continue;

                    // A database qualifies only if it has a USysSetup table and its Admin/Init row
                    // for the Vorlage property holds OLGlobal. The first match wins and ends the
                    // loop. If nothing matches, SageGlobalConnection stays null.
                    if (connection.TableExists("USysSetup"))
                    {
                        // The LIKE pattern has no wildcards, so it acts as an equality filter.
                        // When no row matches, the scalar comes back without a value and the
                        // comparison below fails.
                        var template = connection.ExcecuteScalar<string>(@"SELECT [Value] FROM [USysSetup] WHERE [Tree] = 'Admin' AND [Token] = 'Init' AND [Property] = 'Vorlage' AND [Value] LIKE 'OLGlobal'");
                        if (template == "OLGlobal")
                        {
                            _abxFramework.SageGlobalConnection = connection;
                            break;
                        }
                    }
                }
            }

            // The providers are created fresh on the first call only. Replacements made later
            // through ReplaceInstance survive further calls to CreateRenralinFramework, because
            // those calls return early.
            _abxFramework.ApplicationProvider = new renralinProvider();
            _abxFramework.WaitProvider = new renralinWaitProvider();
            return _abxFramework;
        }

        public Framework()
        {
        }

        

        /// <summary>
        /// Picks the target property from T. IUserData is tested first, so a type implementing both
        /// interfaces replaces User. A type matching neither throws, even though the named overload
        /// could still set it.
        /// </summary>
        public bool ReplaceInstance<T>(T instance) where T : IReplaceableObject
        {
            if (instance == null)
                throw new ArgumentException("Instance can not be null");

            if (typeof(IUserData).IsAssignableFrom(typeof(T)))
                return ReplaceInstance<T>(instance, "User");
            if (typeof(IApplicationProvider).IsAssignableFrom(typeof(T)))
                return ReplaceInstance<T>(instance, "ApplicationProvider");

            throw new ArgumentNullException($"Default property for '{typeof(T).Name}' not found.");
        }

        /// <summary>
        /// The properties have private setters, but CanWrite is still true for them. That makes
        /// this reflection path the way outside code can replace them. If the instance does not fit
        /// the property's type, SetValue throws instead of returning false.
        /// </summary>
        public bool ReplaceInstance<T>(T instance, string property) where T : IReplaceableObject
        {
            // Bekomme die Property anhand des Namens und stell sicher, dass eine gültige gefunden wurde
            var propertyInfo = GetType().GetProperties().FirstOrDefault(p => p.Name == property && p.CanWrite);
            if (propertyInfo != null)
            {
                // Setze den Wert in der Framework-Instanz
                propertyInfo.SetValue(this, instance);
                return true;
            }

            // A name that matches no writable public property ends here. The method never returns
            // false.
            throw new ArgumentNullException($"Property '{property}' not found.");
        }

        public IUserData User { get; private set; }
        public IConnectionData ApplicationConnection { get; private set; }
        public IConnectionData Sage100Connection { get; private set; }
        public IConnectionData SageGlobalConnection { get; private set; }


        public IApplicationProvider ApplicationProvider { get; private set; }
        public IWaitProvider WaitProvider { get; private set; }
    }
}
