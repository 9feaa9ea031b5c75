// Stand-in for Microsoft SQL Server: translation of T-SQL expressions and DDL into MariaDB SQL.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;

namespace SqlServerStandIn
{
    internal sealed partial class Engine
    {
        public readonly HashSet<string> StringVars = new HashSet<string>(StringComparer.OrdinalIgnoreCase);

        /// <summary>
        /// Object ids are CRC32 checksums of the lower-cased name, so an object keeps its id while
        /// its name stays the same; these numbers are not the ids SQL Server would assign, and
        /// every owner is uid 1.
        /// </summary>
        private const string Objects = "SELECT TABLE_NAME AS name, CRC32(LOWER(TABLE_NAME)) AS id, IF(TABLE_TYPE = 'VIEW', 'V', 'U') AS xtype, IF(TABLE_TYPE = 'VIEW', 'V', 'U') AS type, 1 AS uid, 0 AS parent_obj, CREATE_TIME AS crdate FROM information_schema.TABLES WHERE TABLE_SCHEMA = DATABASE() UNION ALL SELECT name, CRC32(LOWER(name)), 'P', 'P', 1, 0, created FROM sqlstandin.procs WHERE db = DATABASE()";
        private const string SysObjects = "SELECT name, id AS object_id, type, CASE type WHEN 'U' THEN 'USER_TABLE' WHEN 'V' THEN 'VIEW' ELSE 'SQL_STORED_PROCEDURE' END AS type_desc, 1 AS schema_id, 0 AS parent_object_id, crdate AS create_date, crdate AS modify_date, 0 AS is_ms_shipped FROM (" + Objects + ") o";
        /// <summary>
        /// length and max_length come from the character octet length, so they are NULL for columns
        /// that do not hold characters, where SQL Server gives a byte size for every type.
        /// </summary>
        private const string Columns = "SELECT CRC32(LOWER(TABLE_NAME)) AS id, CRC32(LOWER(TABLE_NAME)) AS object_id, COLUMN_NAME AS name, ORDINAL_POSITION AS colid, ORDINAL_POSITION AS column_id, CHARACTER_OCTET_LENGTH AS length, CHARACTER_OCTET_LENGTH AS max_length, IF(IS_NULLABLE = 'YES', 1, 0) AS isnullable, IF(IS_NULLABLE = 'YES', 1, 0) AS is_nullable, IF(EXTRA LIKE '%auto_increment%', 1, 0) AS is_identity, NUMERIC_PRECISION AS `precision`, NUMERIC_SCALE AS scale FROM information_schema.COLUMNS WHERE TABLE_SCHEMA = DATABASE()";
        // The catalog with its columns renamed, so that an outer query's column in an argument (OBJECTPROPERTY(Id, ...)) is not taken for the catalog's own.
        private const string ObjectsRenamed = "SELECT name AS obj_name, id AS obj_id, type AS obj_type FROM (" + Objects + ") x";
        private const string Databases = "SELECT SCHEMA_NAME AS name, CRC32(SCHEMA_NAME) AS dbid, CRC32(SCHEMA_NAME) AS database_id FROM information_schema.SCHEMATA WHERE SCHEMA_NAME NOT IN ('mysql', 'sys', 'information_schema', 'performance_schema', 'sqlstandin')";

        private static readonly Dictionary<string, string> Catalog = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase)
        {
            ["SYSOBJECTS"] = Objects,
            ["SYSCOLUMNS"] = Columns,
            ["SYSDATABASES"] = Databases,
            ["SYS.OBJECTS"] = SysObjects,
            ["SYS.TABLES"] = SysObjects + " WHERE o.type = 'U'",
            ["SYS.VIEWS"] = SysObjects + " WHERE o.type = 'V'",
            ["SYS.PROCEDURES"] = SysObjects + " WHERE o.type = 'P'",
            ["SYS.COLUMNS"] = Columns,
            ["SYS.DATABASES"] = Databases,
            ["INFORMATION_SCHEMA.TABLES"] = "SELECT DATABASE() AS TABLE_CATALOG, 'dbo' AS TABLE_SCHEMA, TABLE_NAME, IF(TABLE_TYPE = 'VIEW', 'VIEW', 'BASE TABLE') AS TABLE_TYPE FROM information_schema.TABLES WHERE TABLE_SCHEMA = DATABASE()",
            ["INFORMATION_SCHEMA.COLUMNS"] = "SELECT DATABASE() AS TABLE_CATALOG, 'dbo' AS TABLE_SCHEMA, TABLE_NAME, COLUMN_NAME, ORDINAL_POSITION, COLUMN_DEFAULT, IS_NULLABLE, DATA_TYPE, CHARACTER_MAXIMUM_LENGTH, NUMERIC_PRECISION, NUMERIC_SCALE FROM information_schema.COLUMNS WHERE TABLE_SCHEMA = DATABASE()",
            ["INFORMATION_SCHEMA.ROUTINES"] = "SELECT DATABASE() AS ROUTINE_CATALOG, 'dbo' AS ROUTINE_SCHEMA, name AS ROUTINE_NAME, 'PROCEDURE' AS ROUTINE_TYPE FROM sqlstandin.procs WHERE db = DATABASE()",
        };

        private static readonly HashSet<string> NotAlias = new HashSet<string>(StringComparer.OrdinalIgnoreCase)
        { "WHERE", "INNER", "LEFT", "RIGHT", "FULL", "CROSS", "JOIN", "OUTER", "ON", "ORDER", "GROUP", "HAVING", "UNION", "WITH", "AND", "OR", "FOR", "LIMIT" };

        private static readonly HashSet<string> StringFuncs = new HashSet<string>(StringComparer.OrdinalIgnoreCase)
        { "LEFT", "RIGHT", "SUBSTRING", "LTRIM", "RTRIM", "UPPER", "LOWER", "REPLACE", "CONCAT", "CHAR", "NCHAR", "SPACE", "REPLICATE", "STR", "DATENAME", "OBJECT_NAME", "DB_NAME" };

        public static string Q(string name) => "`" + name.Replace("`", "``") + "`";
        public static string Lit(string s) => "'" + s.Replace("'", "''") + "'";

        private static readonly Regex IsoDate = new Regex(@"^(\d{4})(\d{2})(\d{2}) (\d{1,2}:\d{2}(:\d{2}(\.\d+)?)?)$");
        private static readonly Regex GermanDate = new Regex(@"^(\d{1,2})\.(\d{1,2})\.(\d{4})( \d{1,2}:\d{2}(:\d{2}(\.\d+)?)?)?$");

        /// <summary>Date literals 'yyyyMMdd HH:mm:ss' and 'dd.MM.yyyy' in the form MariaDB reads.</summary>
        private static string DateLit(string s)
        {
            // Any string literal outside a LIKE pattern that has one of these shapes is rewritten,
            // even where it is not meant as a date, and dd.MM.yyyy is always read day first; SQL
            // Server leaves string literals unchanged and reads dates by its DATEFORMAT setting.
            var m = IsoDate.Match(s);
            if (m.Success) return $"{m.Groups[1]}-{m.Groups[2]}-{m.Groups[3]} {m.Groups[4]}";
            m = GermanDate.Match(s);
            if (m.Success) return $"{m.Groups[3]}-{m.Groups[2].Value.PadLeft(2, '0')}-{m.Groups[1].Value.PadLeft(2, '0')}{m.Groups[4]}";
            return s;
        }

        public static int Match(List<Tok> t, int open)
        {
            int d = 0;
            for (int i = open; i < t.Count; i++)
            {
                if (t[i].IsOp("(")) d++;
                else if (t[i].IsOp(")") && --d == 0) return i;
            }
            throw new TsqlError(102, "Incorrect syntax: missing ')'.");
        }

        /// <summary>Splits [a, b) at the commas outside parentheses.</summary>
        public static List<(int A, int B)> Split(List<Tok> t, int a, int b, string sep = ",")
        {
            var r = new List<(int, int)>();
            int d = 0, s = a;
            for (int i = a; i < b; i++)
            {
                if (t[i].IsOp("(")) d++;
                else if (t[i].IsOp(")")) d--;
                else if (d == 0 && t[i].IsOp(sep)) { r.Add((s, i)); s = i + 1; }
            }
            if (b > s) r.Add((s, b));
            return r;
        }

        public string Tr(List<Tok> t) => Tr(t, 0, t.Count);

        private sealed class Text
        {
            private readonly StringBuilder _b = new StringBuilder();
            public void Add(string s)
            {
                if (_b.Length > 0 && !(s.StartsWith(")") || s.StartsWith(",") || s.StartsWith(".") || (s.StartsWith("(") && char.IsLetterOrDigit(_b[_b.Length - 1]))) && _b[_b.Length - 1] != '.')
                    _b.Append(' ');
                _b.Append(s);
            }
            public bool EndsWithDot => _b.Length > 0 && _b[_b.Length - 1] == '.';
            /// <summary>Drops a qualifier "name." written last.</summary>
            public void DropQualifier()
            {
                int i = _b.Length - 1;
                if (i < 0 || _b[i] != '.') return;
                i--;
                if (i >= 0 && _b[i] == '`') { i--; while (i >= 0 && _b[i] != '`') i--; i--; }
                else while (i >= 0 && (char.IsLetterOrDigit(_b[i]) || _b[i] == '_')) i--;
                _b.Length = i + 1;
                while (_b.Length > 0 && _b[_b.Length - 1] == ' ') _b.Length--;
            }
            public override string ToString() => _b.ToString();
        }

        /// <summary>Translates the tokens [a, b) of one expression, clause or statement.</summary>
        public string Tr(List<Tok> t, int a, int b)
        {
            var o = new Text();
            string limit = null;
            var concat = ConcatPlus(t, a, b);
            for (int i = a; i < b; i++)
            {
                var x = t[i];
                var next = i + 1 < b ? t[i + 1] : null;
                if ((x.K == K.Word || x.K == K.Ident) && x.T.Equals("dbo", StringComparison.OrdinalIgnoreCase) && next != null && next.IsOp(".")) { i++; continue; }
                switch (x.K)
                {
                    // A backslash is no escape in a T-SQL LIKE pattern; MariaDB's LIKE takes it as one.
                    case K.Str: o.Add(Lit(i > a && t[i - 1].Is("LIKE") ? x.T.Replace("\\", "\\\\") : DateLit(x.T))); break;
                    case K.Num: o.Add(x.T); break;
                    case K.Ident: o.Add(Q(x.T)); break;
                    case K.Var:
                        switch (x.U)
                        {
                            case "@@IDENTITY": o.Add("CAST(LAST_INSERT_ID() AS DECIMAL(38, 0))"); break;
                            case "@@ROWCOUNT": o.Add(RowCount.ToString()); break;
                            case "@@TRANCOUNT": o.Add(TranCount.ToString()); break;
                            // @@ERROR is always 0, where SQL Server gives the number of the last
                            // statement's error; @@VERSION and @@SERVERNAME are fixed strings.
                            case "@@ERROR": o.Add("0"); break;
                            case "@@SPID": o.Add("CONNECTION_ID()"); break;
                            case "@@VERSION": o.Add("'Microsoft SQL Server stand-in on MariaDB'"); break;
                            case "@@SERVERNAME": o.Add("'localhost'"); break;
                            default: o.Add(x.T); break;
                        }
                        break;
                    case K.Op:
                        if (x.T == "(")
                        {
                            int j = Match(t, i);
                            if (j == i + 2 && t[i + 1].Is("NOLOCK")) { i = j; break; }
                            o.Add("(" + Tr(t, i + 1, j) + ")");
                            i = j;
                        }
                        else if (x.T == "+" && concat.Contains(i)) o.Add("||");
                        else o.Add(x.T);
                        break;
                    case K.Word:
                        if (x.Is("TOP") && i > a && (t[i - 1].Is("SELECT") || t[i - 1].Is("DISTINCT") || t[i - 1].Is("ALL") || t[i - 1].Is("DELETE") || t[i - 1].Is("UPDATE")))
                        {
                            if (next.IsOp("(")) { int j = Match(t, i + 1); limit = Tr(t, i + 2, j); i = j; }
                            else { limit = next.T; i++; }
                            // TOP ... PERCENT drops the limit, so every row comes back where SQL
                            // Server returns only that share; WITH TIES is skipped, so rows tied
                            // with the last one are cut off.
                            if (i + 1 < b && t[i + 1].Is("PERCENT")) { i++; limit = null; }
                            if (i + 2 < b && t[i + 1].Is("WITH") && t[i + 2].Is("TIES")) i += 2;
                            break;
                        }
                        // Table hints in WITH (...) are removed, so they have none of the locking
                        // effect they have in SQL Server.
                        if (x.Is("WITH") && next != null && next.IsOp("(") && i + 2 < b && t[i + 2].K == K.Word && Hints.Contains(t[i + 2].T)) { i = Match(t, i + 1); break; }
                        if (x.Is("CURRENT_TIMESTAMP")) { o.Add("NOW(3)"); break; }
                        string cat = null;
                        int end = i;
                        if ((x.Is("SYS") || x.Is("INFORMATION_SCHEMA")) && next != null && next.IsOp(".") && i + 2 < b) { cat = x.U + "." + t[i + 2].U; end = i + 2; }
                        else if (next == null || !(next.IsOp(".") || next.IsOp("("))) cat = x.U;
                        if (cat != null && Catalog.TryGetValue(cat, out var view) && !(end + 1 < b && t[end + 1].IsOp(".")))
                        {
                            if (o.EndsWithDot) o.DropQualifier();
                            o.Add("(" + view + ")");
                            var after = end + 1 < b ? t[end + 1] : null;
                            if (after == null || !(after.Is("AS") || after.K == K.Ident || (after.K == K.Word && !NotAlias.Contains(after.T)))) o.Add("AS " + Q(t[end].T));
                            i = end;
                            break;
                        }
                        if (next != null && next.IsOp("("))
                        {
                            int j = Match(t, i + 1);
                            var f = Func(x.U, t, i + 2, j);
                            if (f != null) { o.Add(f); i = j; break; }
                        }
                        o.Add(x.T);
                        break;
                }
            }
            if (limit != null) o.Add("LIMIT " + limit);
            return o.ToString();
        }

        private static readonly HashSet<string> Hints = new HashSet<string>(StringComparer.OrdinalIgnoreCase)
        { "NOLOCK", "ROWLOCK", "UPDLOCK", "HOLDLOCK", "READPAST", "TABLOCK", "TABLOCKX", "XLOCK", "PAGLOCK", "READUNCOMMITTED", "READCOMMITTED", "NOWAIT", "INDEX", "SERIALIZABLE", "REPEATABLEREAD" };

        /// <summary>The '+' operators in [a, b) that join strings: a chain of terms with one string in it.</summary>
        private HashSet<int> ConcatPlus(List<Tok> t, int a, int b)
        {
            var r = new HashSet<int>();
            int i = a;
            while (i < b)
            {
                int e = Term(t, i, b, out bool any);
                if (e < 0) { i++; continue; }
                var chain = new List<int>();
                i = e;
                while (i < b && t[i].IsOp("+"))
                {
                    int e2 = Term(t, i + 1, b, out bool s2);
                    if (e2 < 0) break;
                    chain.Add(i); any |= s2; i = e2;
                }
                if (any) r.UnionWith(chain);
            }
            return r;
        }

        private int Term(List<Tok> t, int i, int b, out bool str)
        {
            str = false;
            if (i >= b) return -1;
            var x = t[i];
            if (x.IsOp("(")) { int j = Match(t, i); str = i + 1 < j && (t[i + 1].K == K.Str || ConcatPlus(t, i + 1, j).Count > 0); return j + 1; }
            if (x.K == K.Str) { str = true; return i + 1; }
            if (x.K == K.Num) return i + 1;
            if (x.K == K.Var) { str = StringVars.Contains(x.T); return i + 1; }
            if (x.K != K.Word && x.K != K.Ident) return -1;
            int k = i;
            while (k + 2 < b && t[k + 1].IsOp(".") && (t[k + 2].K == K.Word || t[k + 2].K == K.Ident)) k += 2;
            if (k + 1 < b && t[k + 1].IsOp("("))
            {
                int j = Match(t, k + 1);
                var name = t[k].U;
                str = StringFuncs.Contains(name)
                    || ((name == "CONVERT" || name == "TRY_CONVERT") && j > k + 2 && IsCharType(t[k + 2].U))
                    || ((name == "CAST" || name == "TRY_CAST") && t.Skip(k + 2).Take(j - k - 2).Reverse().TakeWhile(z => !z.Is("AS")).Any(z => IsCharType(z.U)))
                    || (name == "ISNULL" || name == "COALESCE") && t[k + 2].K == K.Str;
                return j + 1;
            }
            return k + 1;
        }

        private static bool IsCharType(string u) => u == "VARCHAR" || u == "NVARCHAR" || u == "CHAR" || u == "NCHAR" || u == "TEXT" || u == "NTEXT" || u == "SYSNAME";

        private static string Unit(string part)
        {
            switch (part.ToUpperInvariant())
            {
                case "YEAR": case "YY": case "YYYY": return "YEAR";
                case "QUARTER": case "QQ": case "Q": return "QUARTER";
                case "MONTH": case "MM": case "M": return "MONTH";
                case "WEEK": case "WK": case "WW": return "WEEK";
                case "HOUR": case "HH": return "HOUR";
                case "MINUTE": case "MI": case "N": return "MINUTE";
                case "SECOND": case "SS": case "S": return "SECOND";
                case "MILLISECOND": case "MS": return "MS";
                // Parts not listed, such as microsecond or nanosecond, fall back to days, where
                // SQL Server uses those units.
                default: return "DAY";
            }
        }

        private static readonly Dictionary<string, string> Styles = new Dictionary<string, string>
        {
            ["104"] = "%d.%m.%Y", ["4"] = "%d.%m.%y", ["112"] = "%Y%m%d", ["120"] = "%Y-%m-%d %H:%i:%s", ["20"] = "%Y-%m-%d %H:%i:%s",
            ["121"] = "%Y-%m-%d %H:%i:%s.%f", ["108"] = "%H:%i:%s", ["103"] = "%d/%m/%Y", ["101"] = "%m/%d/%Y", ["23"] = "%Y-%m-%d",
            ["126"] = "%Y-%m-%dT%H:%i:%s", ["105"] = "%d-%m-%Y", ["102"] = "%Y.%m.%d",
        };

        /// <summary>A T-SQL function call translated, or null to keep it as it is.</summary>
        private string Func(string name, List<Tok> t, int a, int b)
        {
            var args = Split(t, a, b);
            string A(int n) => Tr(t, args[n].A, args[n].B);
            string All() => string.Join(", ", args.Select((_, n) => A(n)));
            string Word(int n) => t[args[n].A].T;
            switch (name)
            {
                case "ISNULL": return "IFNULL(" + All() + ")";
                case "GETDATE": case "SYSDATETIME": return "NOW(3)";
                case "GETUTCDATE": case "SYSUTCDATETIME": return "UTC_TIMESTAMP(3)";
                case "NEWID": return "UUID()";
                case "LEN": return "CHAR_LENGTH(RTRIM(" + A(0) + "))";
                // LENGTH counts bytes in MariaDB's character set, which need not match SQL
                // Server's two bytes per nvarchar character.
                case "DATALENGTH": return "LENGTH(" + A(0) + ")";
                case "CHARINDEX": return "LOCATE(" + All() + ")";
                case "REPLICATE": return "REPEAT(" + All() + ")";
                // Both give this connection's last AUTO_INCREMENT value, so IDENT_CURRENT ignores
                // its table, unlike SQL Server, which returns that table's last identity from any
                // session.
                case "SCOPE_IDENTITY": case "IDENT_CURRENT": return "CAST(LAST_INSERT_ID() AS DECIMAL(38, 0))";
                case "IIF": return "IF(" + All() + ")";
                // A second argument, the month offset, is ignored.
                case "EOMONTH": return "LAST_DAY(" + A(0) + ")";
                // The length and decimal arguments are ignored and nothing is padded, while SQL
                // Server's STR right-justifies to ten characters by default.
                case "STR": return "CAST(" + A(0) + " AS CHAR)";
                // SQL Server's ISNUMERIC also accepts forms such as '1e5' or currency signs, which
                // this pattern rejects.
                case "ISNUMERIC": return "(" + A(0) + " REGEXP '^[-+]?[0-9]*[.]?[0-9]+$')";
                case "DB_NAME": return "DATABASE()";
                case "DB_ID": return args.Count == 0 ? "CRC32(DATABASE())" : "(SELECT CRC32(SCHEMA_NAME) FROM information_schema.SCHEMATA WHERE SCHEMA_NAME = " + A(0) + ")";
                case "SUSER_SNAME": case "SUSER_NAME": case "USER_NAME": return "SUBSTRING_INDEX(USER(), '@', 1)";
                // @@hostname names the database server's machine, while SQL Server's HOST_NAME
                // names the client's workstation.
                case "HOST_NAME": return "@@hostname";
                case "ROUND": return args.Count == 3 && A(2) != "0" ? "TRUNCATE(" + A(0) + ", " + A(1) + ")" : null;
                case "CAST": case "TRY_CAST":
                    {
                        int asAt = Enumerable.Range(a, b - a).Last(k => t[k].Is("AS"));
                        int p = asAt + 1;
                        return "CAST(" + Tr(t, a, asAt) + " AS " + CastType(t, ref p) + ")";
                    }
                case "CONVERT": case "TRY_CONVERT":
                    {
                        int p = args[0].A;
                        var target = t[p].U;
                        var type = CastType(t, ref p);
                        // A style outside this table falls back to a plain CAST with the style
                        // ignored; style 121 gives six fractional digits through %f, where SQL
                        // Server prints three.
                        if (args.Count > 2 && Styles.TryGetValue(A(2), out var fmt))
                        {
                            if (IsCharType(target)) return "DATE_FORMAT(" + A(1) + ", '" + fmt + "')";
                            if (target.StartsWith("DATE")) return "STR_TO_DATE(" + A(1) + ", '" + fmt + "')";
                        }
                        return "CAST(" + A(1) + " AS " + type + ")";
                    }
                case "DATEPART": case "DATENAME":
                    {
                        var part = Word(0).ToUpperInvariant();
                        var e = A(1);
                        if (name == "DATENAME" && (part == "MONTH" || part == "MM" || part == "M")) return "MONTHNAME(" + e + ")";
                        if (name == "DATENAME" && (part == "WEEKDAY" || part == "DW")) return "DAYNAME(" + e + ")";
                        switch (part)
                        {
                            case "DAYOFYEAR": case "DY": case "Y": return "DAYOFYEAR(" + e + ")";
                            case "WEEKDAY": case "DW": case "W": return "DAYOFWEEK(" + e + ")";
                            case "DAY": case "DD": case "D": return "DAYOFMONTH(" + e + ")";
                            case "WEEK": case "WK": case "WW": return "(FLOOR((DAYOFYEAR(" + e + ") + DAYOFWEEK(MAKEDATE(YEAR(" + e + "), 1)) - 2) / 7) + 1)";
                            case "ISO_WEEK": case "ISOWK": case "ISOWW": return "WEEK(" + e + ", 3)";
                        }
                        var u = Unit(part);
                        return u == "MS" ? "FLOOR(MICROSECOND(" + e + ") / 1000)" : u + "(" + e + ")";
                    }
                case "DATEADD":
                    {
                        var u = Unit(Word(0));
                        return u == "MS" ? "DATE_ADD(" + A(2) + ", INTERVAL (" + A(1) + ") * 1000 MICROSECOND)" : "DATE_ADD(" + A(2) + ", INTERVAL (" + A(1) + ") " + u + ")";
                    }
                case "DATEDIFF":
                    {
                        var u = Unit(Word(0));
                        string x = A(1), y = A(2);
                        if (u == "DAY") return "DATEDIFF(" + y + ", " + x + ")";
                        if (u == "YEAR") return "(YEAR(" + y + ") - YEAR(" + x + "))";
                        if (u == "MONTH") return "(YEAR(" + y + ") * 12 + MONTH(" + y + ") - YEAR(" + x + ") * 12 - MONTH(" + x + "))";
                        // TIMESTAMPDIFF counts whole elapsed units, while SQL Server's DATEDIFF
                        // counts boundaries crossed: from 10:59 to 11:01 this gives 0 hours, where
                        // SQL Server gives 1.
                        return u == "MS" ? "FLOOR(TIMESTAMPDIFF(MICROSECOND, " + x + ", " + y + ") / 1000)" : "TIMESTAMPDIFF(" + u + ", " + x + ", " + y + ")";
                    }
                case "OBJECT_ID":
                    {
                        string nm;
                        if (args[0].B - args[0].A == 1 && t[args[0].A].K == K.Str)
                        {
                            var raw = t[args[0].A].T.Replace("[", "").Replace("]", "");
                            raw = raw.Substring(raw.LastIndexOf('.') + 1);
                            nm = Lit(raw);
                        }
                        else nm = "SUBSTRING_INDEX(REPLACE(REPLACE(" + A(0) + ", '[', ''), ']', ''), '.', -1)";
                        return "(SELECT o.obj_id FROM (" + ObjectsRenamed + ") o WHERE o.obj_name = " + nm + (args.Count > 1 ? " AND o.obj_type = TRIM(" + A(1) + ")" : "") + " LIMIT 1)";
                    }
                case "OBJECT_NAME": return "(SELECT o.obj_name FROM (" + ObjectsRenamed + ") o WHERE o.obj_id = (" + A(0) + ") LIMIT 1)";
                case "OBJECTPROPERTY":
                    {
                        var prop = t[args[1].A].T.ToUpperInvariant();
                        // Properties other than these four give 0 for any object, where SQL Server
                        // answers many more.
                        var type = prop == "ISUSERTABLE" || prop == "ISTABLE" ? "U" : prop == "ISPROCEDURE" ? "P" : prop == "ISVIEW" ? "V" : null;
                        return type == null ? "0" : "(SELECT COUNT(*) FROM (" + ObjectsRenamed + ") o WHERE o.obj_id = (" + A(0) + ") AND o.obj_type = '" + type + "')";
                    }
            }
            return null;
        }

        /// <summary>Reads a type name with its arguments at t[p] and moves p past it.</summary>
        private static (string Name, List<string> Args) ReadType(List<Tok> t, ref int p)
        {
            var name = t[p].T.ToUpperInvariant();
            p++;
            var args = new List<string>();
            if (p < t.Count && t[p].IsOp("("))
            {
                int j = Match(t, p);
                for (int k = p + 1; k < j; k++) if (!t[k].IsOp(",")) args.Add(t[k].T.ToUpperInvariant());
                p = j + 1;
            }
            return (name, args);
        }

        private static string CastType(List<Tok> t, ref int p)
        {
            var (n, a) = ReadType(t, ref p);
            switch (n)
            {
                // BIT becomes a general signed integer as well, so CAST(5 AS BIT) gives 5 here and
                // 1 in SQL Server, and values too large for the smaller types raise no overflow
                // error.
                case "INT": case "INTEGER": case "BIGINT": case "SMALLINT": case "TINYINT": case "BIT": return "SIGNED";
                case "DECIMAL": case "NUMERIC": case "DEC": return "DECIMAL(" + (a.Count > 0 ? string.Join(", ", a) : "18, 0") + ")";
                case "MONEY": case "SMALLMONEY": return "DECIMAL(19, 4)";
                case "FLOAT": case "REAL": return "DOUBLE";
                case "DATE": return "DATE";
                case "TIME": return "TIME";
                case "DATETIME": case "DATETIME2": case "SMALLDATETIME": case "DATETIMEOFFSET": return "DATETIME(3)";
                case "BINARY": case "VARBINARY": case "IMAGE": return "BINARY";
                case "UNIQUEIDENTIFIER": return "CHAR(36)";
                default: return a.Count > 0 && a[0] != "MAX" ? "CHAR(" + a[0] + ")" : "CHAR";
            }
        }

        /// <summary>The MariaDB column type for a T-SQL one.</summary>
        private static string DdlType(List<Tok> t, ref int p)
        {
            var (n, a) = ReadType(t, ref p);
            bool max = a.Count > 0 && a[0] == "MAX";
            int len = a.Count > 0 && !max ? int.Parse(a[0]) : 1;
            switch (n)
            {
                case "TINYINT": return "TINYINT UNSIGNED";
                case "BIT": return "TINYINT(1)";
                case "DECIMAL": case "NUMERIC": case "DEC": return "DECIMAL(" + (a.Count > 0 ? string.Join(", ", a) : "18, 0") + ")";
                case "MONEY": return "DECIMAL(19, 4)";
                case "SMALLMONEY": return "DECIMAL(10, 4)";
                case "FLOAT": return a.Count > 0 && len <= 24 ? "FLOAT" : "DOUBLE";
                case "REAL": return "FLOAT";
                case "DATETIME": case "SMALLDATETIME": return "DATETIME(3)";
                // The offset of DATETIMEOFFSET is not stored, and a precision above 6 is cut to 6
                // digits.
                case "DATETIME2": case "DATETIMEOFFSET": return "DATETIME(" + (a.Count > 0 ? Math.Min(len, 6) : 6) + ")";
                case "TIME": return "TIME(" + (a.Count > 0 ? Math.Min(len, 6) : 6) + ")";
                case "CHAR": case "NCHAR": return len <= 255 ? "CHAR(" + len + ")" : "VARCHAR(" + len + ")";
                case "VARCHAR": case "NVARCHAR": return max ? "LONGTEXT" : len <= 1000 ? "VARCHAR(" + len + ")" : "TEXT";
                case "TEXT": case "NTEXT": case "XML": case "SQL_VARIANT": return "LONGTEXT";
                case "SYSNAME": return "VARCHAR(128)";
                case "BINARY": return "BINARY(" + len + ")";
                case "VARBINARY": return max ? "LONGBLOB" : len <= 1000 ? "VARBINARY(" + len + ")" : "BLOB";
                case "IMAGE": return "LONGBLOB";
                case "UNIQUEIDENTIFIER": return "CHAR(36)";
                // This BIGINT column is never filled in or changed on its own, unlike SQL Server's
                // rowversion, which changes with every write to the row.
                case "TIMESTAMP": case "ROWVERSION": return "BIGINT";
                default: return a.Count > 0 ? n + "(" + string.Join(", ", a) + ")" : n;
            }
        }

        private static bool IsConstraint(Tok x) => x.Is("CONSTRAINT") || x.Is("PRIMARY") || x.Is("UNIQUE") || x.Is("FOREIGN") || x.Is("CHECK") || x.Is("INDEX");

        /// <summary>Drops what only SQL Server's storage knows: CLUSTERED, WITH (...), ON [PRIMARY], TEXTIMAGE_ON.</summary>
        private static List<Tok> Strip(List<Tok> t, int a, int b)
        {
            var r = new List<Tok>();
            for (int i = a; i < b; i++)
            {
                var x = t[i];
                if (x.Is("CLUSTERED") || x.Is("NONCLUSTERED") || x.Is("NOT") && i + 2 < b && t[i + 1].Is("FOR") && t[i + 2].Is("REPLICATION")) { if (x.Is("NOT")) i += 2; continue; }
                if (x.Is("WITH") && i + 1 < b && t[i + 1].IsOp("(")) { i = Match(t, i + 1); continue; }
                if (x.Is("WITH") && i + 1 < b && (t[i + 1].Is("CHECK") || t[i + 1].Is("NOCHECK"))) { i++; continue; }
                if ((x.Is("ON") || x.Is("TEXTIMAGE_ON") || x.Is("FILESTREAM_ON")) && i + 1 < b && (t[i + 1].T.Equals("PRIMARY", StringComparison.OrdinalIgnoreCase) && !(i + 2 < b && t[i + 2].Is("KEY")) || t[i + 1].T.Equals("default", StringComparison.OrdinalIgnoreCase))) { i++; continue; }
                if (x.Is("INCLUDE") && i + 1 < b && t[i + 1].IsOp("(")) { i = Match(t, i + 1); continue; }
                if (x.Is("ROWGUIDCOL") || x.Is("SPARSE")) continue;
                // COLLATE and its collation name are dropped, so the column takes the table's
                // default collation.
                if (x.Is("COLLATE")) { i++; continue; }
                r.Add(x);
            }
            return r;
        }

        /// <summary>One column definition: name, type and attributes; IDENTITY gives AUTO_INCREMENT and a key.</summary>
        private string Column(List<Tok> d, List<string> keys, ref string seed)
        {
            int p = 1;
            var sb = new StringBuilder(Tr(d, 0, 1) + " " + DdlType(d, ref p));
            var rest = new List<Tok>();
            for (; p < d.Count; p++)
            {
                if (d[p].Is("IDENTITY"))
                {
                    // Only the seed is kept; the increment of IDENTITY(seed, increment) is
                    // ignored, so values step by MariaDB's auto-increment setting.
                    if (p + 1 < d.Count && d[p + 1].IsOp("(")) { int j = Match(d, p + 1); seed = d[p + 2].T; p = j; }
                    keys.Add("KEY (" + Tr(d, 0, 1) + ")");
                    sb.Append(" AUTO_INCREMENT");
                    continue;
                }
                // The name of a DEFAULT constraint is dropped, so it cannot be referred to later
                // as it can in SQL Server.
                if (d[p].Is("CONSTRAINT") && p + 2 < d.Count && d[p + 2].Is("DEFAULT")) { p++; continue; }
                rest.Add(d[p]);
            }
            if (rest.Count > 0) sb.Append(" " + Tr(Default(rest)));
            return sb.ToString();
        }

        /// <summary>DEFAULT values in parentheses, as MariaDB wants expressions.</summary>
        private static List<Tok> Default(List<Tok> t)
        {
            int i = t.FindIndex(x => x.Is("DEFAULT"));
            if (i < 0 || i + 1 >= t.Count || t[i + 1].IsOp("(")) return t;
            int n = t[i + 1].IsOp("-") || t[i + 1].IsOp("+") ? 2 : 1; // a signed number is one value
            var r = new List<Tok>(t.Take(i + 1)) { new Tok { K = K.Op, T = "(" } };
            r.AddRange(t.Skip(i + 1).Take(n));
            r.Add(new Tok { K = K.Op, T = ")" });
            r.AddRange(t.Skip(i + 1 + n));
            return r;
        }

        private string CreateTable(List<Tok> t)
        {
            int open = t.FindIndex(x => x.IsOp("("));
            int close = Match(t, open);
            // Both #name and ##name become a temporary table of the session, while SQL Server
            // shares ##name tables with every session.
            bool temp = t[open - 1].T.StartsWith("#");
            var keys = new List<string>();
            string seed = null;
            var defs = new List<string>();
            foreach (var (a, b) in Split(t, open + 1, close))
            {
                var d = Strip(t, a, b);
                defs.Add(IsConstraint(d[0]) ? Tr(d) : Column(d, keys, ref seed));
            }
            defs.AddRange(keys);
            return "CREATE " + (temp ? "TEMPORARY " : "") + "TABLE " + Tr(t, 2, open) + " (" + string.Join(", ", defs) + ")" + (seed != null && seed != "1" ? " AUTO_INCREMENT = " + seed : "");
        }

        /// <summary>ALTER TABLE: ADD columns or constraints, DEFAULT ... FOR, ALTER COLUMN, DROP; null when there is nothing to do.</summary>
        private string AlterTable(List<Tok> t)
        {
            int p = 2;
            while (p < t.Count && !(t[p].Is("ADD") || t[p].Is("ALTER") || t[p].Is("DROP") || t[p].Is("CHECK") || t[p].Is("NOCHECK") || t[p].Is("WITH"))) p++;
            var head = "ALTER TABLE " + Tr(t, 2, p) + " ";
            var s = Strip(t, p, t.Count);
            // CHECK and NOCHECK CONSTRAINT change nothing here, where SQL Server turns checking of
            // the constraint on or off.
            if (s.Count == 0 || s[0].Is("CHECK") || s[0].Is("NOCHECK")) return null;
            if (s[0].Is("ADD"))
            {
                int def = s.FindIndex(x => x.Is("DEFAULT")), forAt = s.FindIndex(x => x.Is("FOR"));
                if (def > 0 && forAt > def)
                    return head + "ALTER COLUMN " + Tr(s, forAt + 1, s.Count) + " SET DEFAULT (" + Tr(s, def + 1, forAt) + ")";
                if (IsConstraint(s[1])) return head + Tr(s);
                var keys = new List<string>();
                string seed = null;
                var cols = Split(s, 1, s.Count).Select(r => "ADD COLUMN " + Column(s.GetRange(r.A, r.B - r.A), keys, ref seed)).ToList();
                cols.AddRange(keys.Select(k => "ADD " + k));
                return head + string.Join(", ", cols);
            }
            if (s[0].Is("ALTER") && s[1].Is("COLUMN"))
            {
                var keys = new List<string>();
                string seed = null;
                return head + "MODIFY COLUMN " + Column(s.GetRange(2, s.Count - 2), keys, ref seed);
            }
            return head + Tr(s);
        }
    }
}
