#!/usr/bin/env bash
# Starts the app.box console (bin/renralin.console.exe, built by `dotnet build Solution.slnx`) under
# Xvfb against the SQL Server stand-in. It makes a fresh database $CONSOLE_DATABASE (default
# renralin_console) holding only the console's user, registry, pick list and language tables (from
# db/base.sql) with the operating-system login as user 1, and bin/cfg/console.cfg for it; the
# console creates the rest of its schema. Its registry names the Office Line database
# ${CONSOLE_DATABASE}_ol (made afresh from stubs/OfficeLine/officeline.sql), the start page
# $CONSOLE_START_PAGE (default: a page of the HR API stand-in, which it starts), the document
# library folder $CONSOLE_LIBRARY (default bin/Bibliothek), the text editor for .txt documents, the
# address free fields shown, a pick list group "Anrede", and the user's language $CONSOLE_LANGUAGE
# (a CultureKey of SYS_Sprachen; it holds EN with English captions of the new-document dialog).
# With CONSOLE_DISPLAY set, the console opens on that display instead of Xvfb.
set -eu
root=$(cd "$(dirname "$0")/.." && pwd)
db=${CONSOLE_DATABASE:-renralin_console}
page=${CONSOLE_START_PAGE:-}
library=${CONSOLE_LIBRARY:-$root/bin/Bibliothek}
mkdir -p "$library"
"$root/stubs/SqlServer/start.sh"
[ -n "$page" ] || { page=http://127.0.0.1:${HRAPI_PORT:-18080}/base/getversion; "$root/stubs/HrApi/start.sh"; }
cd "$root/bin"
mkdir -p cfg
touch activatetranslation.txt
LANG=de_DE.UTF-8 MONO_IOMAP=all csharp -r:System.Data -r:System.Windows.Forms -r:bravovel.globals.shared.dll \
  -r:bravovel.globals.shared.database.connectors.mssql.dll -r:renralin.console.shared.dll -r:renralin.framework.dll -e '
var server = Environment.GetEnvironmentVariable("MSSQL_STANDIN") ?? "Server:=127.0.0.1,14330;User:=sa;Password:=Stand1n!";
var master = new bravovel.globals.shared.Database.clsDatabaseConnection(new bravovel.globals.shared.database.connectors.mssql.clsMSSQLConnector(), server + ";Database:=master");
Exception err = null;
master.bExecSQL("IF DB_ID('"'$db'"') IS NOT NULL DROP DATABASE '"$db"'", ref err);
master.bExecSQL("CREATE DATABASE '"$db"'", ref err);
var settings = new bravovel.globals.shared.Database.clsDatabaseSettings(server + ";ServerSystem:=MSSQL;Database:='"$db"';");
var app = new bravovel.globals.shared.Database.clsDatabaseConnection(new bravovel.globals.shared.database.connectors.mssql.clsMSSQLConnector(), settings.ToString());
var tables = new[] { "SYS_Users", "APP_Registry", "APP_Gruppen", "SYS_Sprachen", "SYS_SprachenControls" };
foreach (var block in System.Text.RegularExpressions.Regex.Split(System.IO.File.ReadAllText("db/base.sql"), @"^\s*GO\s*$", System.Text.RegularExpressions.RegexOptions.Multiline).Where(b => tables.Any(t => b.Contains("CREATE TABLE [dbo].[" + t + "]"))))
    if (!app.bExecSQL(block, ref err)) { Console.Error.WriteLine(err); Environment.Exit(1); }
var login = new System.Data.SqlClient.SqlParameter("@Login", Environment.UserName);
if (!app.bExecSQL("INSERT INTO SYS_Users (UserID, LoginName, UserName, GlobalRights) VALUES (1, @Login, @Login, 2)", new System.Data.Common.DbParameter[] { login }, ref err))
    { Console.Error.WriteLine(err); Environment.Exit(1); }
master.bExecSQL("IF DB_ID('"'${db}_ol'"') IS NOT NULL DROP DATABASE '"${db}_ol"'", ref err);
master.bExecSQL("CREATE DATABASE '"${db}_ol"'", ref err);
if (!new bravovel.globals.shared.Database.clsDatabaseConnection(new bravovel.globals.shared.database.connectors.mssql.clsMSSQLConnector(), server + ";Database:='"${db}_ol"'").bExecSQLScript("officeline.sql", "'"$root/stubs/OfficeLine"'"))
    Environment.Exit(1);
// The registry, as the setup assistant and an administrator write it.
var data = renralin.framework.mdlGlobalFramework.goData;
data.RegisterDatabaseSystem("MSSQL", new bravovel.globals.shared.database.connectors.mssql.clsMSSQLConnector());
data.gbConnect(settings);
var crypto = new bravovel.globals.shared.Cryptography.clsTripleDES("ApplicationFramework#001", "$crypt#2");
var registry = new[] {
    renralin.framework.mdlGlobalRegistry.gbWriteRegistry("OLDB", "Server", settings.sServer),
    renralin.framework.mdlGlobalRegistry.gbWriteRegistry("OLDB", "Database", "'"${db}_ol"'"),
    renralin.framework.mdlGlobalRegistry.gbWriteRegistry("OLDB", "User", crypto.Encrypt(settings.sUser)),
    renralin.framework.mdlGlobalRegistry.gbWriteRegistry("OLDB", "Password", crypto.Encrypt(settings.sPassword)),
    renralin.framework.mdlGlobalRegistry.gbWriteRegistry("System", "Konsole", "Startseite", "URL", "'"$page"'"),
    renralin.framework.mdlGlobalRegistry.gbWriteRegistry("System", @"Dokumente\Editoren", "clsDocument", ".txt", "Texteditor"),
    renralin.framework.mdlGlobalRegistry.gbWriteRegistry("System", "DocumentPath", "LibraryDocument", "Path", "'"$library"'"),
    renralin.framework.mdlGlobalRegistry.gbWriteRegistry("System", @"OLViewer\BDF\USER_Branche", "Freifeld", "Anzeigen", "-1"),
    renralin.framework.mdlGlobalRegistry.gbWriteRegistry("System", @"OLViewer\BDF\USER_Stammkunde", "Freifeld", "Anzeigen", "-1"),
    renralin.framework.mdlGlobalRegistry.gbWriteRegistry(1, "*", "System", "UserGrundlagen", "Sprache", "CultureKey", "'"${CONSOLE_LANGUAGE:-(none)}"'"),
    app.bExecSQL("INSERT INTO SYS_Sprachen (CultureKey, Culture, Bezeichnung) VALUES (@Key, @Culture, @Name)",
        new System.Data.Common.DbParameter[] { new System.Data.SqlClient.SqlParameter("@Key", "EN"), new System.Data.SqlClient.SqlParameter("@Culture", "en-US"), new System.Data.SqlClient.SqlParameter("@Name", "English") }, ref err) };
foreach (var caption in new[] { "$this.Text=Add document", "UltraTab1.Text=New document", "UltraTab2.Text=From the archive", "UltraTab3.Text=From the library", "lblDialogCaption.Text=Please enter the required information.", "cmdCancel.Text=Cancel" })
    app.bExecSQL("INSERT INTO SYS_SprachenControls (Form, Property, CultureKey, Value, Aktiv) VALUES (@Form, @Property, @Key, @Value, -1)",
        new System.Data.Common.DbParameter[] { new System.Data.SqlClient.SqlParameter("@Form", "renralin.console.shared.frmDokumentNeu"), new System.Data.SqlClient.SqlParameter("@Property", caption.Split(new[] { (char)61 }, 2)[0]),
                                               new System.Data.SqlClient.SqlParameter("@Key", "EN"), new System.Data.SqlClient.SqlParameter("@Value", caption.Split(new[] { (char)61 }, 2)[1]) }, ref err);
// A pick list group, as the setup assistants make them.
foreach (var item in new[] { "Herr", "Frau" })
    app.bExecSQL("INSERT INTO APP_Gruppen (GroupName, Item, Value) VALUES (@Group, @Item, @Item)",
        new System.Data.Common.DbParameter[] { new System.Data.SqlClient.SqlParameter("@Group", "Anrede"), new System.Data.SqlClient.SqlParameter("@Item", item) }, ref err);
if (registry.Contains(false)) { Console.Error.WriteLine(err); Environment.Exit(1); }
var config = new renralin.console.shared.clsSettings { oDatabaseSettings = settings, gsConfigName = "app.box Konsole" };
Environment.Exit(config.SaveFile("cfg/console.cfg") ? 0 : 1);
'
[ -f cfg/console.cfg ] || exit 1
if [ -n "${CONSOLE_DISPLAY:-}" ]; then
  exec env DISPLAY="$CONSOLE_DISPLAY" LANG=de_DE.UTF-8 MONO_IOMAP=all MONO_BROWSER_ENGINE=webkit mono renralin.console.exe cfg/console.cfg
fi
exec env LANG=de_DE.UTF-8 MONO_IOMAP=all MONO_BROWSER_ENGINE=webkit xvfb-run -a -s "-screen 0 1280x1024x24" mono renralin.console.exe cfg/console.cfg
