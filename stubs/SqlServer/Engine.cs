// Stand-in for Microsoft SQL Server: runs T-SQL batches and procedures on one MariaDB connection
// and writes their results, row counts and errors as TDS tokens.
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Text.RegularExpressions;
using MySqlConnector;

namespace SqlServerStandIn
{
    internal sealed partial class Engine
    {
        /// <summary>
        /// Runs T-SQL on MariaDB rather than SQL Server. Statements are rewritten token by token
        /// and sent to one connection. T-SQL variables, procedure parameters and locals all become
        /// MariaDB session user variables. So they keep their values past the end of a batch and
        /// are shared by every batch, dynamic SQL and procedure on the connection, where SQL Server
        /// scopes them to one batch or module.
        /// </summary>
        public readonly MySqlConnection Db;
        public TokenWriter Out;
        /// <summary>True while an RPC runs: statements end with DONEINPROC.</summary>
        public bool Rpc;
        public int RowCount, TranCount, ReturnStatus;
        public bool NoCount;
        private long _tranId;

        private enum Flow { Next, Return }

        public Engine(MySqlConnection db) { Db = db; }

        private byte DoneToken => Rpc ? (byte)0xFF : (byte)0xFD;
        public byte[] TranBytes => BitConverter.GetBytes(_tranId);

        private MySqlCommand _current;
        /// <summary>Set by an attention: the running statement is cancelled and no further one starts.</summary>
        public volatile bool Cancelled;

        private MySqlCommand Cmd(string sql)
        {
            if (Cancelled) throw new TsqlError(3617, "The operation was cancelled by the user.", 11);
            return _current = new MySqlCommand(sql, Db) { CommandTimeout = 0 };
        }

        public void Cancel()
        {
            Cancelled = true;
            try { _current?.Cancel(); } catch (Exception) { }
        }

        private void Run(string sql) { using var c = Cmd(sql); c.ExecuteNonQuery(); }

        private object Scalar(string sql) { using var c = Cmd(sql); return c.ExecuteScalar(); }

        /// <summary>
        /// SQL Server itself rejects GO, which only client tools split on; here the server splits
        /// on it, and a count after GO is accepted but the part still runs once.
        /// </summary>
        private static readonly Regex Go = new Regex(@"^\s*GO\s*(?:\d+)?\s*;?\s*$", RegexOptions.Multiline | RegexOptions.IgnoreCase);

        /// <summary>Runs a batch (its GO-separated parts one after the other); errors become ERROR tokens.</summary>
        public void Batch(string sql)
        {
            foreach (var part in Go.Split(sql))
            {
                if (string.IsNullOrWhiteSpace(part)) continue;
                var toks = Lexer.Scan(part);
                if (toks.Count == 0) continue;
                Exec(Lexer.Parse(toks), part);
            }
        }

        private Flow Exec(Node n, string text)
        {
            switch (n)
            {
                case Block b:
                    foreach (var item in b.Items) if (Exec(item, text) == Flow.Return) return Flow.Return;
                    return Flow.Next;
                case IfNode f:
                    while (true)
                    {
                        bool yes = Convert.ToInt64(Scalar("SELECT CASE WHEN " + Tr(f.Cond) + " THEN 1 ELSE 0 END")) == 1;
                        if (!yes) return f.Else != null && !f.Loop ? Exec(f.Else, text) : Flow.Next;
                        if (Exec(f.Then, text) == Flow.Return) return Flow.Return;
                        if (!f.Loop) return Flow.Next;
                    }
                default:
                    return Statement(((Stmt)n).T, text);
            }
        }

        private void Done(ushort status, ushort cmd, long count)
        {
            if (NoCount) status = (ushort)(status & ~0x10);
            Out.Done(DoneToken, status, cmd, count);
        }

        private Flow Statement(List<Tok> t, string text)
        {
            var f = t[0];
            switch (f.U)
            {
                case "SET":
                    if (t.Count > 2 && t[1].K == K.Var && !t[1].T.StartsWith("@@"))
                    {
                        var op = t[2].T;
                        var expr = Tr(t, 3, t.Count);
                        if (op == "+=" || op == "-=") expr = t[1].T + (StringVars.Contains(t[1].T) && op == "+=" ? " || " : " " + op[0] + " ") + "(" + expr + ")";
                        Run("SET " + t[1].T + " = " + expr);
                    }
                    else if (t.Count > 1 && t[1].Is("NOCOUNT")) NoCount = t[2].Is("ON");
                    else if (t.Count > 1 && t[1].Is("TRANSACTION")) Run(Tr(t).Replace("SNAPSHOT", "REPEATABLE READ"));
                    return Flow.Next;
                case "DECLARE":
                    foreach (var (a, b) in Split(t, 1, t.Count))
                    {
                        if (b - a < 2 || t[a].K != K.Var) continue;
                        if (t[a + 1].Is("TABLE") || t[a + 1].Is("CURSOR") || (t[a + 1].Is("AS") && t[a + 2].Is("TABLE"))) throw new TsqlError(50000, "DECLARE of a table or cursor is not supported by the stand-in.");
                        int p = t[a + 1].Is("AS") ? a + 2 : a + 1;
                        var type = t[p].U;
                        if (IsCharType(type)) StringVars.Add(t[a].T); else StringVars.Remove(t[a].T);
                        int eq = Enumerable.Range(a, b - a).FirstOrDefault(k => t[k].IsOp("="));
                        Run("SET " + t[a].T + " = " + (eq > 0 ? Tr(t, eq + 1, b) : "NULL"));
                    }
                    return Flow.Next;
                case "SELECT": return Select(t);
                case "WITH": Query(Tr(t), true); return Flow.Next;
                case "INSERT": return Insert(t);
                case "UPDATE": case "DELETE": case "MERGE": case "TRUNCATE":
                    {
                        int n = NonQuery(Tr(t));
                        Done(0x10, 0, n);
                        return Flow.Next;
                    }
                case "CREATE": case "ALTER": case "DROP":
                    Ddl(t, text);
                    Done(0, 0, 0);
                    return Flow.Next;
                case "EXEC": case "EXECUTE": ExecStatement(t); return Flow.Next;
                case "RETURN":
                    ReturnStatus = t.Count > 1 ? Convert.ToInt32(Scalar("SELECT " + Tr(t, 1, t.Count))) : 0;
                    return Flow.Return;
                case "BEGIN":
                    if (t.Count > 1 && t[1].Is("DISTRIBUTED")) throw new TsqlError(50000, "Distributed transactions are not supported by the stand-in.");
                    Begin(0);
                    return Flow.Next;
                case "COMMIT": Commit(); return Flow.Next;
                case "ROLLBACK":
                    var name = t.Skip(1).FirstOrDefault(x => !(x.Is("TRAN") || x.Is("TRANSACTION") || x.Is("WORK")));
                    Rollback(name?.T);
                    return Flow.Next;
                case "SAVE": Save(t.Last().T); return Flow.Next;
                case "USE": Use(t[1].T); return Flow.Next;
                // Only CHECKIDENT with a new value does anything; without one it neither reports
                // nor corrects the identity, and other DBCC commands do nothing and send no DONE
                // token, unlike SQL Server.
                case "DBCC":
                    if (t.Count > 3 && t[1].Is("CHECKIDENT"))
                    {
                        var args = Split(t, 3, Match(t, 2));
                        var table = t[args[0].A].T.Replace("[", "").Replace("]", "");
                        table = table.Substring(table.LastIndexOf('.') + 1);
                        if (args.Count > 2)
                            Run("ALTER TABLE " + Q(table) + " AUTO_INCREMENT = " + (long.Parse(t[args[2].A].T) + 1));
                    }
                    return Flow.Next;
                case "PRINT":
                    Out.Error(0, 0, Convert.ToString(Scalar("SELECT " + Tr(t, 1, t.Count))), true);
                    return Flow.Next;
                case "RAISERROR":
                    {
                        // The state and any substitution arguments are ignored, so placeholders
                        // such as %s or %d stay in the message as written, where SQL Server fills
                        // them in; WITH options after the parentheses are ignored too.
                        var args = Split(t, 2, Match(t, 1));
                        var msg = Convert.ToString(Scalar("SELECT " + Tr(t, args[0].A, args[0].B)));
                        var sev = args.Count > 1 ? Convert.ToByte(Scalar("SELECT " + Tr(t, args[1].A, args[1].B))) : (byte)16;
                        if (sev > 10) throw new TsqlError(50000, msg, sev);
                        Out.Error(50000, sev, msg, true);
                        return Flow.Next;
                    }
                case "THROW":
                    {
                        var args = Split(t, 1, t.Count);
                        throw new TsqlError(Convert.ToInt32(Scalar("SELECT " + Tr(t, args[0].A, args[0].B))), Convert.ToString(Scalar("SELECT " + Tr(t, args[1].A, args[1].B))));
                    }
                // These succeed with no effect and no DONE token: no permission changes, and
                // WAITFOR returns at once instead of waiting.
                case "GRANT": case "DENY": case "REVOKE": case "WAITFOR": case "CHECKPOINT":
                    return Flow.Next;
                default:
                    NonQuery(Tr(t));
                    Done(0, 0, 0);
                    return Flow.Next;
            }
        }

        private Flow Select(List<Tok> t)
        {
            int p = 1;
            while (p < t.Count && (t[p].Is("DISTINCT") || t[p].Is("ALL"))) p++;
            if (p < t.Count && t[p].Is("TOP")) p += t[p + 1].IsOp("(") ? Match(t, p + 1) - p + 1 : 2;
            if (p + 1 < t.Count && t[p].K == K.Var && t[p + 1].IsOp("="))
            {
                // SELECT @v = expr, ...: assignments, no result set.
                var copy = new List<Tok>(t);
                int d = 0;
                for (int i = p; i < copy.Count; i++)
                {
                    if (copy[i].IsOp("(")) d++;
                    else if (copy[i].IsOp(")")) d--;
                    else if (d == 0 && copy[i].Is("FROM")) break;
                    else if (d == 0 && copy[i].K == K.Var && i + 1 < copy.Count && copy[i + 1].IsOp("="))
                        copy[i + 1] = new Tok { K = K.Op, T = ":=" };
                }
                RowCount = Query(Tr(copy), false);
                return Flow.Next;
            }
            Query(Tr(t), true);
            return Flow.Next;
        }

        private Flow Insert(List<Tok> t)
        {
            int o = t.FindIndex(x => x.Is("OUTPUT"));
            if (o < 0)
            {
                int n = NonQuery(Tr(t));
                Done(0x10, 0, n);
                return Flow.Next;
            }
            int e = o + 1;
            while (e < t.Count && !(t[e].Is("VALUES") || t[e].Is("SELECT") || t[e].Is("DEFAULT"))) e++;
            var cols = new List<Tok>();
            for (int i = o + 1; i < e; i++)
                if (!((t[i].Is("inserted")) && i + 1 < e && t[i + 1].IsOp("."))) cols.Add(t[i]); else i++;
            var rest = t.Take(o).Concat(t.Skip(e)).ToList();
            Query(Tr(rest) + " RETURNING " + Tr(cols), true);
            return Flow.Next;
        }

        private int NonQuery(string sql)
        {
            using var c = Cmd(sql);
            RowCount = c.ExecuteNonQuery();
            return RowCount;
        }

        /// <summary>Runs a query; sends its result set when asked. Gives the number of rows.</summary>
        private int Query(string sql, bool send)
        {
            using var c = Cmd(sql);
            using var r = c.ExecuteReader();
            int rows = 0;
            do
            {
                if (r.FieldCount == 0) { rows = r.RecordsAffected; continue; }
                var data = new List<object[]>();
                while (r.Read())
                {
                    var v = new object[r.FieldCount];
                    r.GetValues(v);
                    data.Add(v);
                }
                rows = data.Count;
                if (send) SendRows(r, data);
            } while (r.NextResult());
            RowCount = rows;
            return rows;
        }

        private void SendRows(MySqlDataReader r, List<object[]> data)
        {
            var schema = r.GetSchemaTable();
            int n = r.FieldCount;
            var types = new TdsType[n];
            for (int i = 0; i < n; i++)
            {
                var t = r.GetFieldType(i);
                var row = schema?.Rows[i];
                long size = row != null && row["ColumnSize"] is int cs ? cs : -1;
                int scale = row != null && row["NumericScale"] is int ns ? ns : 0;
                bool computed = row == null || string.IsNullOrEmpty(row["BaseTableName"] as string);
                var vals = data.Select(d => d[i]).Where(v => v != null && !(v is DBNull)).ToList();
                if (t == typeof(long) && computed && vals.All(v => (long)v >= int.MinValue && (long)v <= int.MaxValue)) t = typeof(int);
                if (t == typeof(ulong) && row != null && row["ProviderType"] is MySqlDbType pt && pt == MySqlDbType.Bit && size == 1) t = typeof(bool);
                if (t == typeof(ulong) && vals.All(v => (ulong)v <= long.MaxValue)) t = vals.All(v => (ulong)v <= int.MaxValue) ? typeof(int) : typeof(long);
                if (t == typeof(decimal)) scale = Math.Max(scale, vals.Select(v => (decimal.GetBits((decimal)v)[3] >> 16) & 0xFF).DefaultIfEmpty(0).Max());
                if (t == typeof(string) && vals.Any(v => ((string)v).Length > size)) size = -1;
                if (t == typeof(byte[]) && vals.Any(v => ((byte[])v).Length > size)) size = -1;
                types[i] = TdsType.For(t, size, Math.Min(scale, 38));
            }
            var w = Out.W;
            w.Write((byte)0x81);
            w.Write((ushort)n);
            for (int i = 0; i < n; i++)
            {
                w.Write(0);
                // Every column is reported nullable with updatability unknown, whatever the table
                // defines.
                w.Write((ushort)0x09);
                types[i].WriteInfo(w);
                Out.BVarchar(r.GetName(i));
            }
            foreach (var d in data)
            {
                w.Write((byte)0xD1);
                for (int i = 0; i < n; i++) types[i].WriteValue(w, d[i]);
            }
            Done(0x10, 0xC1, data.Count);
        }

        private void Ddl(List<Tok> t, string text)
        {
            int k = 1;
            if (t[1].Is("OR") && t[2].Is("ALTER")) k = 3;
            var kind = t[k].U;
            if (kind == "UNIQUE" || kind == "CLUSTERED" || kind == "NONCLUSTERED") kind = "INDEX";
            switch (kind)
            {
                case "PROCEDURE": case "PROC":
                    {
                        int p = k + 1;
                        if (f(t[0]) == "DROP")
                        {
                            if (t[p].Is("IF")) p += 2;
                            foreach (var (a, b) in Split(t, p, t.Count))
                                NonQuery("DELETE FROM sqlstandin.procs WHERE db = DATABASE() AND name = " + Lit(t[b - 1].T));
                            return;
                        }
                        while (p + 1 < t.Count && t[p + 1].IsOp(".")) p += 2;
                        var name = t[p].T;
                        bool exists = Convert.ToInt64(Scalar("SELECT COUNT(*) FROM sqlstandin.procs WHERE db = DATABASE() AND name = " + Lit(name))) > 0;
                        if (exists && t[0].Is("CREATE") && k == 1) throw new TsqlError(2714, "There is already an object named '" + name + "' in the database.");
                        // The body is stored as text and not parsed, so its syntax errors surface
                        // only when it is called, while SQL Server rejects them at CREATE.
                        var body = p + 1 < t.Count ? text.Substring(t[p + 1].Pos) : "";
                        using var c = Cmd("REPLACE INTO sqlstandin.procs (db, name, body, created) VALUES (DATABASE(), @n, @b, NOW())");
                        c.Parameters.AddWithValue("@n", name);
                        c.Parameters.AddWithValue("@b", body);
                        c.ExecuteNonQuery();
                        return;
                    }
                case "TABLE":
                    if (t[0].Is("CREATE")) Run(CreateTable(t));
                    else if (t[0].Is("ALTER")) { var s = AlterTable(t); if (s != null) Run(s); }
                    else Run((t.Skip(2).Any(x => x.T.StartsWith("#")) ? "DROP TEMPORARY " : "DROP ") + Tr(t, 1, t.Count));
                    return;
                case "DATABASE":
                    // ALTER DATABASE succeeds here without changing anything.
                    if (t[0].Is("ALTER")) return;
                    Run(t[0].U + " DATABASE " + (t[k + 1].Is("IF") ? Tr(t, k + 1, k + 4) : Tr(t, k + 1, k + 2)));
                    return;
                case "VIEW":
                    if (f(t[0]) == "DROP") { Run(Tr(t)); return; }
                    int asAt = t.FindIndex(x => x.Is("AS"));
                    Run("CREATE OR REPLACE VIEW " + Tr(t, k + 1, asAt) + " AS " + Tr(t, asAt + 1, t.Count));
                    return;
                case "INDEX":
                    if (f(t[0]) == "DROP" && t.Count > 3 && t[3].IsOp(".") && !t.Any(x => x.Is("ON")))
                    {
                        Run("DROP INDEX " + Tr(t, 4, 5) + " ON " + Tr(t, 2, 3));
                        return;
                    }
                    Run(Tr(Strip(t, 0, t.Count)));
                    return;
                case "SCHEMA": case "USER": case "LOGIN": case "ROLE": case "STATISTICS":
                    // These succeed without creating or dropping anything, so a schema, user,
                    // login, role or statistics object never exists here.
                    return;
                default:
                    throw new TsqlError(50000, "The stand-in does not support " + t[0].U + " " + kind + ".");
            }
            string f(Tok x) => x.U;
        }

        private void Use(string db)
        {
            var old = Db.Database;
            Db.ChangeDatabase(db);
            Out.EnvChange(1, db, old ?? "");
        }

        // Transactions: nested BEGIN only counts; the outermost COMMIT or any ROLLBACK ends it.
        public void Begin(int isolation)
        {
            if (TranCount == 0)
            {
                // TDS levels are 1 read uncommitted, 3 repeatable read and 4 serializable. 5,
                // snapshot, becomes REPEATABLE READ, as SNAPSHOT does in SET TRANSACTION, without
                // SQL Server's row versioning. 0, which asks for no change, gives READ COMMITTED
                // instead of keeping the session's level.
                var level = isolation == 1 ? "READ UNCOMMITTED" : isolation == 3 || isolation == 5 ? "REPEATABLE READ" : isolation == 4 ? "SERIALIZABLE" : "READ COMMITTED";
                Run("SET TRANSACTION ISOLATION LEVEL " + level);
                Run("START TRANSACTION");
                _tranId++;
                Out.EnvChange(8, TranBytes, new byte[0]);
            }
            TranCount++;
        }

        public void Commit()
        {
            if (TranCount == 0) throw new TsqlError(3902, "The COMMIT TRANSACTION request has no corresponding BEGIN TRANSACTION.");
            if (--TranCount > 0) return;
            Run("COMMIT");
            Out.EnvChange(9, new byte[0], TranBytes);
        }

        public void Rollback(string savepoint)
        {
            if (TranCount == 0) throw new TsqlError(3903, "The ROLLBACK TRANSACTION request has no corresponding BEGIN TRANSACTION.");
            if (!string.IsNullOrEmpty(savepoint) && _savepoints.Contains(savepoint))
            {
                Run("ROLLBACK TO SAVEPOINT " + Q(savepoint));
                return;
            }
            Run("ROLLBACK");
            TranCount = 0;
            _savepoints.Clear();
            Out.EnvChange(10, new byte[0], TranBytes);
        }

        private readonly HashSet<string> _savepoints = new HashSet<string>(StringComparer.OrdinalIgnoreCase);

        public void Save(string name)
        {
            Run("SAVEPOINT " + Q(name));
            _savepoints.Add(name);
        }

        /// <summary>Sets user variables (parameters) to values, in one statement.</summary>
        public void SetVars(IList<(string Name, object Value)> vars)
        {
            if (vars.Count == 0) return;
            using var c = Cmd("SET " + string.Join(", ", vars.Select((v, n) => v.Name + " = @__p" + n)));
            for (int n = 0; n < vars.Count; n++)
            {
                var v = vars[n].Value;
                c.Parameters.AddWithValue("@__p" + n, v is Guid g ? g.ToString() : v);
                if (v is string) StringVars.Add(vars[n].Name); else StringVars.Remove(vars[n].Name);
            }
            c.ExecuteNonQuery();
        }

        public object[] ReadVars(IList<string> names)
        {
            if (names.Count == 0) return new object[0];
            using var c = Cmd("SELECT " + string.Join(", ", names));
            using var r = c.ExecuteReader();
            r.Read();
            var v = new object[names.Count];
            r.GetValues(v);
            return v;
        }

        /// <summary>EXEC [@rc =] name args | EXEC (string) | EXEC sp_executesql ...</summary>
        private void ExecStatement(List<Tok> t)
        {
            int p = 1;
            if (t[p].IsOp("("))
            {
                var sql = Convert.ToString(Scalar("SELECT " + Tr(t, p + 1, Match(t, p))));
                Batch(sql);
                return;
            }
            string rcVar = null;
            if (t[p].K == K.Var && t[p + 1].IsOp("=")) { rcVar = t[p].T; p += 2; }
            while (p + 1 < t.Count && t[p + 1].IsOp(".")) p += 2;
            var name = t[p].T;
            p++;
            var args = Split(t, p, t.Count);
            var exprs = new List<string>();
            var list = new List<(string Param, int Expr, bool Output, string Target)>();
            foreach (var (a, b) in args)
            {
                int s = a, e = b;
                string param = null;
                if (t[s].K == K.Var && s + 1 < e && t[s + 1].IsOp("=")) { param = t[s].T; s += 2; }
                bool output = t[e - 1].Is("OUTPUT") || t[e - 1].Is("OUT");
                if (output) e--;
                if (t[s].Is("DEFAULT")) continue;
                exprs.Add(Tr(t, s, e));
                list.Add((param, exprs.Count - 1, output, output ? t[s].T : null));
            }
            var values = exprs.Count > 0 ? ReadVars(exprs) : new object[0];
            if (name.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase))
            {
                // The parameter definition, the second argument, is skipped: each parameter takes
                // the type of the value passed, not the declared one.
                var vars = list.Skip(2).Select(x => (x.Param, values[x.Expr])).ToList();
                SetVars(vars);
                Batch(Convert.ToString(values[0]));
                foreach (var x in list.Skip(2).Where(x => x.Output && x.Target != x.Param)) Run("SET " + x.Target + " = " + x.Param);
                return;
            }
            var call = list.Select(x => new Arg { Name = x.Param, Value = values[x.Expr], Output = x.Output }).ToList();
            var outs = CallProc(name, call, out int status);
            for (int n = 0; n < list.Count; n++)
                if (list[n].Output && outs.TryGetValue(call[n], out var v)) SetVars(new[] { (list[n].Target, v) });
            if (rcVar != null) Run("SET " + rcVar + " = " + status);
        }

        public sealed class Arg { public string Name; public object Value; public bool Output; }

        /// <summary>Runs a stored procedure (its T-SQL kept in sqlstandin.procs); gives the values of its OUTPUT arguments.</summary>
        public Dictionary<Arg, object> CallProc(string name, List<Arg> args, out int status)
        {
            var body = Scalar("SELECT body FROM sqlstandin.procs WHERE db = DATABASE() AND name = " + Lit(name)) as string;
            if (body == null) throw new TsqlError(2812, "Could not find stored procedure '" + name + "'.");
            var t = Lexer.Scan(body);
            int asAt = 0, d = 0;
            for (; asAt < t.Count; asAt++)
            {
                if (t[asAt].IsOp("(")) d++;
                else if (t[asAt].IsOp(")")) d--;
                else if (d == 0 && t[asAt].Is("AS")) break;
            }
            int from = 0, to = asAt;
            if (to > 0 && t[0].IsOp("(") && Match(t, 0) == to - 1) { from = 1; to--; }
            var vars = new List<(string, object)>();
            var bound = new Dictionary<string, Arg>(StringComparer.OrdinalIgnoreCase);
            var positional = args.Where(a => a.Name == null).ToList();
            int pos = 0;
            var parms = new List<(string Name, Arg Arg)>();
            foreach (var (a, b) in Split(t, from, to))
            {
                var pname = t[a].T;
                var arg = args.FirstOrDefault(x => string.Equals(x.Name, pname, StringComparison.OrdinalIgnoreCase)) ?? (pos < positional.Count ? positional[pos++] : null);
                int eq = Enumerable.Range(a, b - a).FirstOrDefault(k => t[k].IsOp("="));
                object value;
                if (arg != null) value = arg.Value;
                else if (eq > 0)
                {
                    int e = b;
                    while (e > eq && (t[e - 1].Is("OUTPUT") || t[e - 1].Is("OUT") || t[e - 1].Is("READONLY"))) e--;
                    value = Scalar("SELECT " + Tr(t, eq + 1, e));
                }
                else throw new TsqlError(201, "Procedure or function '" + name + "' expects parameter '" + pname + "', which was not supplied.");
                vars.Add((pname, value));
                parms.Add((pname, arg));
                int tp = a + 1 < b && t[a + 1].Is("AS") ? a + 2 : a + 1;
                if (tp < b && IsCharType(t[tp].U)) StringVars.Add(pname);
            }
            SetVars(vars);
            ReturnStatus = 0;
            bool noCount = NoCount;
            try { Exec(Lexer.Parse(t.Skip(asAt + 1).ToList()), body); }
            finally { NoCount = noCount; }
            status = ReturnStatus;
            var outs = parms.Where(x => x.Arg != null && x.Arg.Output).ToList();
            var vals = ReadVars(outs.Select(x => x.Name).ToList());
            var r = new Dictionary<Arg, object>();
            for (int n = 0; n < outs.Count; n++) r[outs[n].Arg] = vals[n];
            return r;
        }
    }
}
