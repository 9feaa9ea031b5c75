/*
 * Builds, once per test run, a Renralin framework on three freshly created SQL Server databases,
 * and lets tests create further databases from SQL scripts. The first read of Framework runs
 * Create, which does the following in order: it creates the app, Office Line and global databases,
 * seeds them, connects the global framework state, and writes the Office Line registry values. It
 * then attaches the global database, signs in user 7 and builds the framework. App and OfficeLine
 * are that framework's two connections, cast back to ConnectionData. Every database goes through
 * CreateDatabase, which drops and recreates it, so a run never sees an earlier run's data.
 */
using System;
using System.IO;
using System.Text.RegularExpressions;
using Belrevex.Essentials;
using bravovel.globals.shared.Cryptography;
using bravovel.globals.shared.Database;
using bravovel.globals.shared.database.connectors.mssql;
using renralin.core.Models;
using renralin.framework;
using renralin.framework.users;

namespace tests.cs.Core
{
    /// <summary>
    /// The console's state that part 002 starts from, on the SQL Server stand-in (or the server that
    /// MSSQL_STANDIN names): the app.box database (console schema), the Office Line database (its
    /// stand-in schema) and an Office Line template database, connected through
    /// renralin.framework with user 7 signed in; and the framework that part 002 builds from them.
    /// </summary>
    internal static class CoreFixture
    {
        /// <summary>
        /// Two directory levels above the test assembly: for an assembly in /x/bin, Root is /x, and
        /// all script paths are resolved against it.
        /// </summary>
        public static readonly string Root = Path.GetDirectoryName(Path.GetDirectoryName(typeof(CoreFixture).Assembly.Location));
        /// <summary>
        /// Only sServer, sUser and sPassword of this parsed setting are read later; each database
        /// gets its own settings through Settings.
        /// </summary>
        private static readonly clsDatabaseSettings server = new clsDatabaseSettings(
            (Environment.GetEnvironmentVariable("MSSQL_STANDIN") ?? "Server:=127.0.0.1,14330;User:=sa;Password:=Stand1n!") + ";ServerSystem:=MSSQL;Database:=master;");
        /// <summary>
        /// Lazy runs Create at most once, even under concurrent access; if Create throws, later
        /// reads rethrow the same exception.
        /// </summary>
        private static readonly Lazy<Framework> framework = new Lazy<Framework>(Create);

        public static Framework Framework => framework.Value;
        public static ConnectionData App => (ConnectionData)Framework.ApplicationConnection;
        public static ConnectionData OfficeLine => (ConnectionData)Framework.Sage100Connection;

        private static Framework Create()
        {
            var app = CreateDatabase("core002_app", "001_renralinconsoleshared/src/db/base.sql");
            CreateDatabase("core002_ol", "stubs/OfficeLine/officeline.sql");
            CreateDatabase("core002_global", "stubs/OfficeLine/officeline.sql")
                .ExecuteSQL("INSERT INTO USysSetup (Tree, Token, Property, Value) VALUES ('Admin', 'Init', 'Vorlage', 'OLGlobal')");
            // The SuperUser row for user 7 matches the clsUser(7) signed in below.
            app.ExecuteSQL("INSERT INTO SYS_Users (UserID, LoginName, UserName, SuperUser) VALUES (7, 'tester', 'Test User', 1)");

            var connector = new clsMSSQLConnector();
            // The connector must be registered under "MSSQL" before connecting, because the
            // settings name that database system.
            mdlGlobalFramework.goData.RegisterDatabaseSystem("MSSQL", connector);
            mdlGlobalFramework.goData.gbConnect(Settings("core002_app"));
            var crypto = new clsTripleDES("ApplicationFramework#001", "$crypt#2");
            mdlGlobalRegistry.gbWriteRegistry("OLDB", "Server", server.sServer);
            mdlGlobalRegistry.gbWriteRegistry("OLDB", "Database", "core002_ol");
            // User and password go into the registry encrypted with this TripleDES instance;
            // server and database are stored in plain text.
            mdlGlobalRegistry.gbWriteRegistry("OLDB", "User", crypto.Encrypt(server.sUser));
            mdlGlobalRegistry.gbWriteRegistry("OLDB", "Password", crypto.Encrypt(server.sPassword));
            // Only this second connect's result is checked, after the registry values exist; a
            // failure stops the fixture here.
            if (!mdlGlobalFramework.goData.gbConnect(Settings("core002_app")))
                throw new InvalidOperationException("app.box database not connected");
            mdlGlobalFramework.goData.oDatabases.Add("Global", new clsDatabaseConnection(connector, Settings("core002_global").ToString()));
            mdlGlobalFramework.goUserData = new clsUser(7);
            return Framework.CreateRenralinFramework();
        }

        private static clsDatabaseSettings Settings(string database) =>
            new clsDatabaseSettings("MSSQL", server.sServer, server.sUser, server.sPassword, database);

        /// <summary>A new database with the scripts run on it (batches split at GO).</summary>
        public static ConnectionData CreateDatabase(string name, params string[] scripts)
        {
            var master = new ConnectionData(server.sServer, "master", server.sUser, server.sPassword);
            // Dropping first lets the fixture be rerun; the name is inserted unquoted, so it must
            // be a plain identifier.
            master.ExecuteSQL($"IF DB_ID('{name}') IS NOT NULL DROP DATABASE {name}");
            master.ExecuteSQL($"CREATE DATABASE {name}");
            var data = new ConnectionData(server.sServer, name, server.sUser, server.sPassword);
            // Batches are split at lines holding only GO: "A\nGO\nB" yields "A\n" and "\nB", and
            // whitespace-only pieces are skipped.
            foreach (var script in scripts)
                foreach (var batch in Regex.Split(File.ReadAllText(Path.Combine(Root, script)), @"^\s*GO\s*$", RegexOptions.Multiline))
                    if (!string.IsNullOrWhiteSpace(batch))
                        data.ExecuteSQL(batch);
            return data;
        }
    }
}
