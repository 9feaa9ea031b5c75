// Stand-in for Microsoft SQL Server: the listener and one TDS session per client connection
// (PRELOGIN, LOGIN7, SQL batches, RPC, transaction manager requests, attention, reset).
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using MySqlConnector;

namespace SqlServerStandIn
{
    internal static class Program
    {
        public static string MariaHost = "127.0.0.1";
        public static int MariaPort = 13306;

        /// <summary>Arguments: [port] [MariaDB host] [MariaDB port] [admin user] [admin password].</summary>
        private static int Main(string[] args)
        {
            int port = args.Length > 0 ? int.Parse(args[0]) : 14330;
            if (args.Length > 1) MariaHost = args[1];
            if (args.Length > 2) MariaPort = int.Parse(args[2]);
            string user = args.Length > 3 ? args[3] : "sa", password = args.Length > 4 ? args[4] : "Stand1n!";
            using (var c = new MySqlConnection(Session.ConnectionString(user, password, null)))
            {
                c.Open();
                using var cmd = new MySqlCommand("CREATE DATABASE IF NOT EXISTS sqlstandin; CREATE DATABASE IF NOT EXISTS master; " +
                    "CREATE TABLE IF NOT EXISTS sqlstandin.procs (db VARCHAR(64) NOT NULL, name VARCHAR(128) NOT NULL, body LONGTEXT NOT NULL, created DATETIME NOT NULL, PRIMARY KEY (db, name))", c);
                cmd.ExecuteNonQuery();
            }
            var listener = new TcpListener(IPAddress.Loopback, port);
            listener.Start();
            Console.WriteLine("SQL Server stand-in listening on 127.0.0.1:" + port);
            while (true)
            {
                var client = listener.AcceptTcpClient();
                new Thread(() => new Session(client).Run()) { IsBackground = true }.Start();
            }
        }
    }

    internal sealed class Session
    {
        private readonly TcpClient _client;
        private readonly TdsPipe _pipe;
        private MySqlConnection _db;
        private Engine _engine;
        private string _loginDb;
        private bool _busy, _attention;

        private static readonly bool Trace = Environment.GetEnvironmentVariable("SQLSTANDIN_TRACE") == "1";

        public Session(TcpClient client) { _client = client; client.NoDelay = true; _pipe = new TdsPipe(client.GetStream()); }

        public static string ConnectionString(string user, string password, string db) => new MySqlConnectionStringBuilder
        {
            Server = Program.MariaHost, Port = (uint)Program.MariaPort, UserID = user, Password = password, Database = db ?? "",
            AllowUserVariables = true, Pooling = false, DefaultCommandTimeout = 0, CharacterSet = "utf8mb4", IgnoreCommandTransaction = true,
            ConvertZeroDateTime = true, NoBackslashEscapes = true, SslMode = MySqlSslMode.None,
        }.ConnectionString;

        public void Run()
        {
            try
            {
                var queue = new System.Collections.Concurrent.BlockingCollection<(byte, byte, byte[])?>();
                new Thread(() =>
                {
                    while (true)
                    {
                        (byte, byte, byte[])? m;
                        try { m = _pipe.Read(); } catch (Exception) { m = null; }
                        // An attention while a request runs cancels it; the reply waits for the request's end.
                        lock (queue) if (m != null && m.Value.Item1 == 0x06 && _busy) { _attention = true; _engine?.Cancel(); continue; }
                        queue.Add(m);
                        if (m == null) return;
                    }
                }) { IsBackground = true }.Start();
                while (true)
                {
                    var msg = queue.Take();
                    if (msg == null) break;
                    var (type, status, data) = msg.Value;
                    if (Trace) Console.WriteLine($"[{GetHashCode()}] message {type:X2} status {status:X2} length {data.Length}");
                    var w = new TokenWriter();
                    if (_engine != null) { _engine.Out = w; if ((status & 0x18) != 0) Reset((status & 0x08) != 0); }
                    switch (type)
                    {
                        // The PRELOGIN reply is the same for every client and the client's
                        // PRELOGIN data is never read, whereas SQL Server shapes its reply from
                        // the options the client sent.
                        case 0x12: _pipe.Write(0x04, PreLogin()); continue;
                        case 0x10:
                            if (!Login(data, w)) { _pipe.Write(0x04, w.Finish(0xFD)); return; }
                            _pipe.Write(0x04, w.Finish(0xFD));
                            continue;
                        case 0x06: w.Done(0xFD, 0x20, 0, 0); _pipe.Write(0x04, w.Finish(0xFD)); continue;
                    }
                    if (_engine == null) return;
                    _engine.Cancelled = false;
                    _busy = true;
                    var r = new BinaryReader(new MemoryStream(data), Encoding.Unicode);
                    r.BaseStream.Position = r.ReadInt32();
                    byte final = 0xFD;
                    try
                    {
                        switch (type)
                        {
                            case 0x01:
                                _engine.Rpc = false;
                                if (Trace) Console.WriteLine(Encoding.Unicode.GetString(data, (int)r.BaseStream.Position, data.Length - (int)r.BaseStream.Position));
                                _engine.Batch(Encoding.Unicode.GetString(data, (int)r.BaseStream.Position, data.Length - (int)r.BaseStream.Position));
                                break;
                            case 0x03: final = 0xFE; Rpc(r, w); break;
                            case 0x0E: Transaction(r, w); break;
                            // Bulk load and every other message type get error 50000 here, while
                            // SQL Server accepts bulk load requests.
                            default: throw new TsqlError(50000, "TDS message type " + type + " is not supported by the stand-in.");
                        }
                    }
                    catch (Exception ex)
                    {
                        // Only the MariaDB errors listed in SqlNumber keep a matching number; any
                        // other failure goes out as number 50000 with class 16, where SQL Server
                        // would send its own number and severity.
                        var (number, cls) = ex is TsqlError te ? (te.Number, te.Class) : ex is MySqlException me ? (SqlNumber(me.Number), (byte)16) : (50000, (byte)16);
                        w.Error(number, cls, ex.Message);
                        w.Done(final, 0x02, 0, 0);
                        if (!(ex is TsqlError || ex is MySqlException)) Console.Error.WriteLine(ex);
                    }
                    lock (queue)
                    {
                        _busy = false;
                        if (_attention) { _attention = false; w.Done(0xFD, 0x20, 0, 0); final = 0xFD; }
                    }
                    _pipe.Write(0x04, w.Finish(final));
                }
            }
            catch (IOException) { }
            catch (Exception ex) { Console.Error.WriteLine(ex); }
            finally
            {
                _db?.Dispose();
                _client.Close();
            }
        }

        /// <summary>SQL Server's numbers for the MariaDB errors that callers tell apart.</summary>
        private static int SqlNumber(int mariaDb)
        {
            switch (mariaDb)
            {
                case 1062: return 2627;
                case 1146: return 208;
                case 1054: return 207;
                case 1050: return 2714;
                case 1064: return 102;
                case 1048: case 1364: return 515;
                case 1451: case 1452: return 547;
                case 1213: return 1205;
                case 1049: return 911;
                default: return 50000;
            }
        }

        private static byte[] PreLogin()
        {
            var m = new MemoryStream();
            var opts = new (byte Token, byte[] Data)[]
            {
                (0x00, new byte[] { 15, 0, 0x07, 0xD0, 0, 0 }), (0x01, new byte[] { 2 }), (0x02, new byte[] { 0 }),
                (0x03, new byte[4]), (0x04, new byte[] { 0 }),
            };
            int offset = opts.Length * 5 + 1;
            foreach (var (token, d) in opts)
            {
                m.WriteByte(token); m.WriteByte((byte)(offset >> 8)); m.WriteByte((byte)offset);
                m.WriteByte((byte)(d.Length >> 8)); m.WriteByte((byte)d.Length);
                offset += d.Length;
            }
            m.WriteByte(0xFF);
            foreach (var (_, d) in opts) m.Write(d, 0, d.Length);
            return m.ToArray();
        }

        private static string Field(byte[] d, int at)
        {
            int off = BitConverter.ToUInt16(d, at), len = BitConverter.ToUInt16(d, at + 2);
            return Encoding.Unicode.GetString(d, off, len * 2);
        }

        /// <summary>LOGIN7: the SQL login is checked by MariaDB itself.</summary>
        private bool Login(byte[] d, TokenWriter w)
        {
            int packetSize = BitConverter.ToInt32(d, 8);
            string user = Field(d, 40), db = Field(d, 68);
            int off = BitConverter.ToUInt16(d, 44), len = BitConverter.ToUInt16(d, 46);
            var pw = new byte[len * 2];
            for (int i = 0; i < pw.Length; i++) { int b = d[off + i] ^ 0xA5; pw[i] = (byte)(((b & 0x0F) << 4) | (b >> 4)); }
            if (string.IsNullOrEmpty(db)) db = "master";
            try
            {
                _db = new MySqlConnection(ConnectionString(user, Encoding.Unicode.GetString(pw), db));
                _db.Open();
            }
            catch (MySqlException ex)
            {
                _db = null;
                if (ex.Number == 1049) w.Error(4060, 11, $"Cannot open database \"{db}\" requested by the login. The login failed.");
                w.Error(18456, 14, $"Login failed for user '{user}'.");
                w.Done(0xFD, 0x02, 0, 0);
                return false;
            }
            _loginDb = db;
            _engine = new Engine(_db) { Out = w };
            if (packetSize >= 512 && packetSize <= 32767) _pipe.PacketSize = packetSize;
            w.EnvChange(1, db, "master");
            w.EnvChange(7, TdsType.Collation, new byte[0]);
            w.EnvChange(4, _pipe.PacketSize.ToString(), _pipe.PacketSize.ToString());
            var prog = "Microsoft SQL Server";
            w.W.Write((byte)0xAD); w.W.Write((ushort)(1 + 4 + 1 + prog.Length * 2 + 4));
            w.W.Write((byte)1); w.W.Write(new byte[] { 0x74, 0x00, 0x00, 0x04 });
            w.BVarchar(prog);
            w.W.Write(new byte[] { 15, 0, 0x07, 0xD0 });
            w.Done(0xFD, 0, 0, 0);
            return true;
        }

        /// <summary>The reset-connection flags of a pooled connection: the login's database, default options and (unless told to keep it) no transaction.</summary>
        private void Reset(bool endTransaction)
        {
            var w = _engine.Out;
            if (endTransaction && _engine.TranCount > 0) { _engine.Rollback(null); }
            _engine.Out = w;
            // Only the database, NOCOUNT and the engine's string variables are restored here,
            // while SQL Server's connection reset also drops the session's temporary tables and
            // restores every SET option.
            if (!string.Equals(_db.Database, _loginDb, StringComparison.OrdinalIgnoreCase)) _db.ChangeDatabase(_loginDb);
            _engine.NoCount = false;
            _engine.StringVars.Clear();
            w.Buf.SetLength(0);
        }

        private void Transaction(BinaryReader r, TokenWriter w)
        {
            int kind = r.ReadUInt16();
            switch (kind)
            {
                case 5:
                    int iso = r.ReadByte();
                    _engine.Begin(iso);
                    break;
                case 7: case 8:
                    string name = ReadB(r);
                    int flags = r.BaseStream.Position < r.BaseStream.Length ? r.ReadByte() : 0;
                    if (kind == 7) _engine.Commit(); else _engine.Rollback(name);
                    if ((flags & 1) != 0) _engine.Begin(r.ReadByte());
                    break;
                case 9: _engine.Save(ReadB(r)); break;
                default: throw new TsqlError(50000, "Distributed transactions are not supported by the stand-in.");
            }
            w.Done(0xFD, 0, 0, 0);
        }

        private static string ReadB(BinaryReader r) { int n = r.ReadByte(); return Encoding.Unicode.GetString(r.ReadBytes(n * 2)); }

        private sealed class Param { public string Name; public bool Output; public TdsType Type; public object Value; }

        /// <summary>RPC: sp_executesql with its parameters, or a stored procedure by name.</summary>
        private void Rpc(BinaryReader r, TokenWriter w)
        {
            _engine.Rpc = true;
            int nameLen = r.ReadUInt16();
            string proc = nameLen == 0xFFFF ? "#" + r.ReadUInt16() : Encoding.Unicode.GetString(r.ReadBytes(nameLen * 2));
            r.ReadUInt16();
            var ps = new List<Param>();
            while (r.BaseStream.Position < r.BaseStream.Length)
            {
                var p = new Param { Name = ReadB(r) };
                p.Output = (r.ReadByte() & 1) != 0;
                p.Type = TdsType.ReadInfo(r);
                p.Value = p.Type.ReadValue(r);
                ps.Add(p);
                if (r.BaseStream.Position < r.BaseStream.Length && (data(r) == 0xFF || data(r) == 0x80)) break;
            }
            static int data(BinaryReader br) { var at = br.BaseStream.Position; int b = br.BaseStream.ReadByte(); br.BaseStream.Position = at; return b; }
            int status = 0;
            List<(Param P, object V)> outs;
            if (proc == "#10" || proc.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase))
            {
                // The second parameter, the declaration string, is skipped, so the declared types
                // are never checked against the values as SQL Server checks them.
                var vars = ps.Skip(2).ToList();
                _engine.SetVars(vars.Select(p => (p.Name, p.Value)).ToList());
                _engine.Batch(Convert.ToString(ps[0].Value));
                var o = vars.Where(p => p.Output).ToList();
                var vals = _engine.ReadVars(o.Select(p => p.Name).ToList());
                outs = o.Select((p, n) => (p, vals[n])).ToList();
            }
            else
            {
                // Numbered system procedures other than 10, such as sp_prepare and sp_execute,
                // fail here, while SQL Server runs them.
                if (proc.StartsWith("#")) throw new TsqlError(50000, "System procedure " + proc + " is not supported by the stand-in.");
                var args = ps.Select(p => new Engine.Arg { Name = string.IsNullOrEmpty(p.Name) ? null : p.Name, Value = p.Value, Output = p.Output }).ToList();
                // The database and schema parts of the name are dropped and only the last part is
                // looked up, whereas SQL Server resolves the full multi-part name.
                var res = _engine.CallProc(proc.Split('.').Last().Trim('[', ']'), args, out status);
                outs = ps.Where(p => p.Output).Select(p => (p, res.TryGetValue(args[ps.IndexOf(p)], out var v) ? v : null)).ToList();
            }
            w.W.Write((byte)0x79); w.W.Write(status);
            int ordinal = 0;
            foreach (var (p, v) in outs)
            {
                var t = Returned(p.Type);
                w.W.Write((byte)0xAC); w.W.Write((ushort)ordinal++);
                w.BVarchar(p.Name); w.W.Write((byte)1); w.W.Write(0); w.W.Write((ushort)0x09);
                t.WriteInfo(w.W);
                t.WriteValue(w.W, v);
            }
            w.Done(0xFE, 0, 0, 0);
        }

        /// <summary>The type an OUTPUT parameter is sent back in: the caller's, in a form the stand-in writes.</summary>
        private static TdsType Returned(TdsType t)
        {
            switch (t.Type)
            {
                case 0x30: case 0x34: case 0x38: case 0x7F: return new TdsType(0x26, t.Len);
                case 0x32: return new TdsType(0x68, 1);
                case 0x3B: case 0x3E: return new TdsType(0x6D, t.Len);
                case 0x3C: case 0x7A: case 0x6E: return new TdsType(0x6A, 17, 38, 4);
                case 0x6C: return new TdsType(0x6A, 17, t.Prec, t.Scale);
                case 0x3D: case 0x3A: return new TdsType(0x6F, 8);
                case 0x2B: return new TdsType(0x2A, 0, 0, t.Scale);
                case 0xA7: case 0xAF: case 0x23: return new TdsType(0xE7, t.Len > 0 && t.Len <= 4000 ? t.Len * 2 : 0xFFFF);
                case 0xEF: case 0x63: return new TdsType(0xE7, t.Len > 0 && t.Len <= 8000 ? t.Len : 0xFFFF);
                case 0xAD: case 0x22: return new TdsType(0xA5, t.Len > 0 && t.Len <= 8000 ? t.Len : 0xFFFF);
                case 0x1F: return new TdsType(0xE7, 0xFFFF);
                default: return t;
            }
        }
    }
}
