#!/usr/bin/env bash
# Starts the app.box console (bin/renralin.console.exe, built by `dotnet build Solution.slnx`) under
# Xvfb against the SQL Server stand-in. It makes a fresh database $CONSOLE_DATABASE (default
# renralin_console) holding only the console's user table (from db/base.sql) with the
# operating-system login as user 1, and bin/cfg/console.cfg for it; the console creates the rest of
# its schema. With CONSOLE_DISPLAY set, the console opens on that display instead of Xvfb.
set -eu
root=$(cd "$(dirname "$0")/.." && pwd)
db=${CONSOLE_DATABASE:-renralin_console}
"$root/stubs/SqlServer/start.sh"
cd "$root/bin"
mkdir -p cfg
LANG=de_DE.UTF-8 MONO_IOMAP=all csharp -r:System.Data -r:System.Windows.Forms -r:bravovel.globals.shared.dll \
  -r:bravovel.globals.shared.database.connectors.mssql.dll -r:renralin.console.shared.dll -e '
var server = Environment.GetEnvironmentVariable("MSSQL_STANDIN") ?? "Server:=127.0.0.1,14330;User:=sa;Password:=Stand1n!";
var master = new bravovel.globals.shared.Database.clsDatabaseConnection(new bravovel.globals.shared.database.connectors.mssql.clsMSSQLConnector(), server + ";Database:=master");
Exception err = null;
master.bExecSQL("IF DB_ID('"'$db'"') IS NOT NULL DROP DATABASE '"$db"'", ref err);
master.bExecSQL("CREATE DATABASE '"$db"'", ref err);
var settings = new bravovel.globals.shared.Database.clsDatabaseSettings(server + ";ServerSystem:=MSSQL;Database:='"$db"';");
var app = new bravovel.globals.shared.Database.clsDatabaseConnection(new bravovel.globals.shared.database.connectors.mssql.clsMSSQLConnector(), settings.ToString());
var usersTable = System.Text.RegularExpressions.Regex.Split(System.IO.File.ReadAllText("db/base.sql"), @"^\s*GO\s*$", System.Text.RegularExpressions.RegexOptions.Multiline).First(b => b.Contains("CREATE TABLE [dbo].[SYS_Users]"));
var login = new System.Data.SqlClient.SqlParameter("@Login", Environment.UserName);
if (!app.bExecSQL(usersTable, ref err) || !app.bExecSQL("INSERT INTO SYS_Users (UserID, LoginName, UserName, GlobalRights) VALUES (1, @Login, @Login, 2)", new System.Data.Common.DbParameter[] { login }, ref err))
    { Console.Error.WriteLine(err); Environment.Exit(1); }
var config = new renralin.console.shared.clsSettings { oDatabaseSettings = settings, gsConfigName = "app.box Konsole" };
Environment.Exit(config.SaveFile("cfg/console.cfg") ? 0 : 1);
'
[ -f cfg/console.cfg ] || exit 1
if [ -n "${CONSOLE_DISPLAY:-}" ]; then
  exec env DISPLAY="$CONSOLE_DISPLAY" LANG=de_DE.UTF-8 MONO_IOMAP=all MONO_BROWSER_ENGINE=webkit mono renralin.console.exe cfg/console.cfg
fi
exec env LANG=de_DE.UTF-8 MONO_IOMAP=all MONO_BROWSER_ENGINE=webkit xvfb-run -a -s "-screen 0 1280x1024x24" mono renralin.console.exe cfg/console.cfg
