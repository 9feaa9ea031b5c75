// Stand-in for Microsoft SQL Server: the TDS wire format (packets, tokens, the data types of
// parameters and results) as far as System.Data.SqlClient uses it.
using System;
using System.Collections.Generic;
using System.IO;
using System.Net.Sockets;
using System.Text;

namespace SqlServerStandIn
{
    /// <summary>Reads whole TDS messages and writes responses split into packets.</summary>
    internal sealed class TdsPipe
    {
        private readonly NetworkStream _net;
        public int PacketSize = 4096;

        public TdsPipe(NetworkStream net) { _net = net; }

        /// <summary>Reads one message: its type, the status of its first packet and its payload; null at the end.</summary>
        public (byte Type, byte Status, byte[] Data)? Read()
        {
            var data = new MemoryStream();
            byte type = 0, status = 0;
            bool first = true;
            while (true)
            {
                var head = ReadExact(8);
                if (head == null) return null;
                int len = (head[2] << 8) | head[3];
                var body = ReadExact(len - 8);
                if (body == null) return null;
                if (first) { type = head[0]; status = head[1]; first = false; }
                data.Write(body, 0, body.Length);
                if ((head[1] & 1) != 0) return (type, status, data.ToArray());
            }
        }

        private byte[] ReadExact(int n)
        {
            var b = new byte[n];
            int got = 0;
            while (got < n)
            {
                int r = _net.Read(b, got, n - got);
                if (r <= 0) return null;
                got += r;
            }
            return b;
        }

        public void Write(byte type, byte[] data)
        {
            int max = PacketSize - 8, pos = 0;
            byte id = 1;
            do
            {
                int n = Math.Min(max, data.Length - pos);
                var p = new byte[n + 8];
                p[0] = type;
                p[1] = (byte)(pos + n >= data.Length ? 1 : 0);
                p[2] = (byte)((n + 8) >> 8); p[3] = (byte)(n + 8);
                // Bytes 4 and 5 of every header, the session id, stay zero here, while SQL Server
                // puts the session's id in the packets it sends.
                p[6] = id++;
                Buffer.BlockCopy(data, pos, p, 8, n);
                _net.Write(p, 0, p.Length);
                pos += n;
            } while (pos < data.Length);
        }
    }

    /// <summary>A TDS TYPE_INFO: the type byte with its length, precision and scale.</summary>
    internal sealed class TdsType
    {
        public byte Type;
        public int Len;
        public byte Prec, Scale;
        public bool Plp => Len == 0xFFFF && (Type == 0xE7 || Type == 0xA5 || Type == 0xA7 || Type == 0xEF || Type == 0xAD || Type == 0xAF);

        /// <summary>
        /// Every character type this stub writes carries these same five collation bytes, while SQL
        /// Server sends the collation of the column or database.
        /// </summary>
        public static readonly byte[] Collation = { 0x09, 0x04, 0xD0, 0x00, 0x34 };

        public TdsType(byte type, int len = 0, byte prec = 0, byte scale = 0) { Type = type; Len = len; Prec = prec; Scale = scale; }

        /// <summary>The type to send back for a .NET value.</summary>
        public static TdsType For(Type t, long size = -1, int scale = 0)
        {
            if (t == typeof(bool)) return new TdsType(0x68, 1);
            if (t == typeof(byte)) return new TdsType(0x26, 1);
            if (t == typeof(short) || t == typeof(sbyte)) return new TdsType(0x26, 2);
            if (t == typeof(int) || t == typeof(ushort)) return new TdsType(0x26, 4);
            if (t == typeof(long) || t == typeof(uint)) return new TdsType(0x26, 8);
            if (t == typeof(decimal) || t == typeof(ulong)) return new TdsType(0x6A, 17, 38, (byte)scale);
            if (t == typeof(float)) return new TdsType(0x6D, 4);
            if (t == typeof(double)) return new TdsType(0x6D, 8);
            // DateTime and DateTimeOffset go out as the same 8-byte date type, so a DateTimeOffset
            // loses its offset and keeps only its clock time, unlike a datetimeoffset value
            // returned by SQL Server.
            if (t == typeof(DateTime) || t == typeof(DateTimeOffset)) return new TdsType(0x6F, 8);
            if (t == typeof(TimeSpan)) return new TdsType(0x29, 5, 0, 7);
            if (t == typeof(Guid)) return new TdsType(0x24, 16);
            if (t == typeof(byte[])) return new TdsType(0xA5, size > 0 && size <= 8000 ? (int)size : 0xFFFF);
            return new TdsType(0xE7, size > 0 && size <= 4000 ? (int)size * 2 : 0xFFFF);
        }

        public static TdsType ReadInfo(BinaryReader r)
        {
            var t = new TdsType(r.ReadByte());
            switch (t.Type)
            {
                case 0x26: case 0x68: case 0x6D: case 0x6E: case 0x6F: case 0x24:
                    t.Len = r.ReadByte(); break;
                case 0x6A: case 0x6C:
                    t.Len = r.ReadByte(); t.Prec = r.ReadByte(); t.Scale = r.ReadByte(); break;
                case 0x29: case 0x2A: case 0x2B:
                    t.Scale = r.ReadByte(); break;
                case 0xA5: case 0xAD:
                    t.Len = r.ReadUInt16(); break;
                case 0xA7: case 0xAF: case 0xE7: case 0xEF:
                    // The client's five collation bytes are skipped and never used: ReadValue
                    // decodes these character types as UTF-16 or code page 1252 whatever the
                    // collation, while SQL Server decodes single-byte text by its collation's code
                    // page.
                    t.Len = r.ReadUInt16(); r.ReadBytes(5); break;
                case 0x22:
                    t.Len = r.ReadInt32(); break;
                case 0x23: case 0x63:
                    t.Len = r.ReadInt32(); r.ReadBytes(5); break;
                case 0x30: t.Len = 1; break;
                case 0x32: t.Len = 1; break;
                case 0x34: t.Len = 2; break;
                case 0x38: t.Len = 4; break;
                case 0x7F: t.Len = 8; break;
                case 0x3B: t.Len = 4; break;
                case 0x3E: t.Len = 8; break;
                case 0x3D: t.Len = 8; break;
                case 0x3A: t.Len = 4; break;
                case 0x3C: t.Len = 8; break;
                case 0x7A: t.Len = 4; break;
                case 0x28: case 0x1F: break;
                // Type codes without a case here, for example table-valued or XML parameters,
                // throw, where SQL Server accepts them.
                default: throw new NotSupportedException("TDS type 0x" + t.Type.ToString("X2") + " is not supported");
            }
            return t;
        }

        private bool FixedLen => Type == 0x30 || Type == 0x32 || Type == 0x34 || Type == 0x38 || Type == 0x7F || Type == 0x3B || Type == 0x3E || Type == 0x3D || Type == 0x3A || Type == 0x3C || Type == 0x7A;

        /// <summary>Reads a parameter value of this type; DBNull for NULL.</summary>
        public object ReadValue(BinaryReader r)
        {
            byte[] b;
            if (Type == 0x1F) return DBNull.Value;
            if (Plp) b = ReadPlp(r);
            else if (FixedLen) b = r.ReadBytes(Len);
            else if (Type == 0x22 || Type == 0x23 || Type == 0x63)
            {
                int n = r.ReadInt32();
                b = n < 0 ? null : r.ReadBytes(n);
            }
            else if (Type == 0xA5 || Type == 0xAD || Type == 0xA7 || Type == 0xAF || Type == 0xE7 || Type == 0xEF)
            {
                int n = r.ReadUInt16();
                b = n == 0xFFFF ? null : r.ReadBytes(n);
            }
            else
            {
                int n = r.ReadByte();
                b = n == 0 ? null : r.ReadBytes(n);
            }
            if (b == null) return DBNull.Value;
            switch (Type)
            {
                case 0x30: case 0x34: case 0x38: case 0x7F: case 0x26:
                    return b.Length == 1 ? b[0] : b.Length == 2 ? BitConverter.ToInt16(b, 0) : b.Length == 4 ? (object)BitConverter.ToInt32(b, 0) : BitConverter.ToInt64(b, 0);
                case 0x32: case 0x68: return b[0] != 0;
                case 0x3B: case 0x3E: case 0x6D:
                    return b.Length == 4 ? (object)BitConverter.ToSingle(b, 0) : BitConverter.ToDouble(b, 0);
                case 0x3C: case 0x7A: case 0x6E:
                    long m = b.Length == 4 ? BitConverter.ToInt32(b, 0) : ((long)BitConverter.ToInt32(b, 0) << 32) | BitConverter.ToUInt32(b, 4);
                    return m / 10000m;
                case 0x3D: case 0x3A: case 0x6F:
                    if (b.Length == 4) return new DateTime(1900, 1, 1).AddDays(BitConverter.ToUInt16(b, 0)).AddMinutes(BitConverter.ToUInt16(b, 2));
                    return new DateTime(1900, 1, 1).AddDays(BitConverter.ToInt32(b, 0)).AddTicks((long)Math.Round(BitConverter.ToUInt32(b, 4) * 100000L / 3.0));
                case 0x6A: case 0x6C:
                    var bits = new int[4];
                    for (int i = 1; i < b.Length && i < 13; i++) bits[(i - 1) / 4] |= b[i] << (8 * ((i - 1) % 4));
                    return new decimal(bits[0], bits[1], bits[2], b[0] == 0, Scale);
                case 0x24: return new Guid(b);
                case 0x28: return DateFromDays(b, 0);
                case 0x29: return TimeSpan.FromTicks(TimeTicks(b, 0, b.Length));
                case 0x2A:
                    return DateFromDays(b, b.Length - 3).AddTicks(TimeTicks(b, 0, b.Length - 3));
                case 0x2B:
                    // The offset is added to the stored UTC time and then dropped, so the
                    // parameter becomes a DateTime holding local clock time, while SQL Server
                    // keeps the value together with its offset.
                    var utc = DateFromDays(b, b.Length - 5).AddTicks(TimeTicks(b, 0, b.Length - 5));
                    return utc.AddMinutes(BitConverter.ToInt16(b, b.Length - 2));
                case 0xE7: case 0xEF: case 0x63: return Encoding.Unicode.GetString(b);
                case 0xA7: case 0xAF: case 0x23: return Latin.GetString(b);
                default: return b;
            }
        }

        public static readonly Encoding Latin = GetLatin();
        private static Encoding GetLatin() { try { return Encoding.GetEncoding(1252); } catch { return Encoding.GetEncoding(28591); } }

        private static DateTime DateFromDays(byte[] b, int at) => new DateTime(1, 1, 1).AddDays(b[at] | (b[at + 1] << 8) | (b[at + 2] << 16));

        private long TimeTicks(byte[] b, int at, int n)
        {
            long v = 0;
            for (int i = n - 1; i >= 0; i--) v = (v << 8) | b[at + i];
            for (int s = Scale; s < 7; s++) v *= 10;
            return v;
        }

        private static byte[] ReadPlp(BinaryReader r)
        {
            ulong total = r.ReadUInt64();
            if (total == ulong.MaxValue) return null;
            var m = new MemoryStream();
            while (true)
            {
                int n = r.ReadInt32();
                if (n == 0) return m.ToArray();
                var c = r.ReadBytes(n);
                m.Write(c, 0, c.Length);
            }
        }

        public void WriteInfo(BinaryWriter w)
        {
            w.Write(Type);
            switch (Type)
            {
                case 0x6A: w.Write((byte)Len); w.Write(Prec); w.Write(Scale); break;
                case 0x29: case 0x2A: w.Write(Scale); break;
                case 0x28: break;
                case 0xE7: w.Write((ushort)Len); w.Write(Collation); break;
                case 0xA5: w.Write((ushort)Len); break;
                default: w.Write((byte)Len); break;
            }
        }

        /// <summary>Writes a value (converted to this type) as a row or return value.</summary>
        public void WriteValue(BinaryWriter w, object v)
        {
            bool nul = v == null || v is DBNull;
            if (v is byte[] raw && Type != 0xA5) v = Encoding.UTF8.GetString(raw);
            if (v is string str && Type != 0xE7 && Type != 0xA5 && Type != 0x24 && decimal.TryParse(str, System.Globalization.NumberStyles.Float, Inv, out var num)) v = num;
            switch (Type)
            {
                case 0xE7:
                case 0xA5:
                    byte[] b = nul ? null : Type == 0xA5 ? ToBytes(v) : Encoding.Unicode.GetBytes(ToText(v));
                    if (Plp)
                    {
                        if (b == null) { w.Write(ulong.MaxValue); return; }
                        w.Write((ulong)b.Length);
                        if (b.Length > 0) { w.Write(b.Length); w.Write(b); }
                        w.Write(0);
                    }
                    else if (b == null) w.Write((ushort)0xFFFF);
                    else { w.Write((ushort)b.Length); w.Write(b); }
                    return;
            }
            if (nul) { w.Write((byte)0); return; }
            switch (Type)
            {
                case 0x26:
                    w.Write((byte)Len);
                    long l = Convert.ToInt64(v is bool bb ? (bb ? 1 : 0) : v, Inv);
                    if (Len == 1) w.Write((byte)l); else if (Len == 2) w.Write((short)l); else if (Len == 4) w.Write((int)l); else w.Write(l);
                    return;
                case 0x68: w.Write((byte)1); w.Write((byte)(Convert.ToBoolean(v, Inv) ? 1 : 0)); return;
                case 0x6D:
                    w.Write((byte)Len);
                    if (Len == 4) w.Write(Convert.ToSingle(v, Inv)); else w.Write(Convert.ToDouble(v, Inv));
                    return;
                case 0x6A:
                    decimal d = decimal.Round(Convert.ToDecimal(v, Inv), Scale);
                    var parts = BitsOf(d, Scale);
                    w.Write((byte)17); w.Write((byte)(d < 0 ? 0 : 1)); w.Write(parts);
                    return;
                case 0x6F:
                    var dt = v is DateTimeOffset o ? o.DateTime : Convert.ToDateTime(v, Inv);
                    int days = (int)Math.Floor((dt - new DateTime(1900, 1, 1)).TotalDays);
                    long t300 = (long)Math.Round((dt - new DateTime(1900, 1, 1).AddDays(days)).Ticks * 3 / 100000.0);
                    if (t300 >= 300L * 86400) { days++; t300 = 0; }
                    w.Write((byte)8); w.Write(days); w.Write((uint)t300);
                    return;
                case 0x28:
                    w.Write((byte)3); WriteDays(w, Convert.ToDateTime(v, Inv)); return;
                case 0x2A:
                    var d2 = v is DateTimeOffset o2 ? o2.DateTime : Convert.ToDateTime(v, Inv);
                    w.Write((byte)(TimeLen + 3)); WriteTime(w, d2.TimeOfDay.Ticks); WriteDays(w, d2); return;
                case 0x29:
                    var ts = v is TimeSpan tsp ? tsp : Convert.ToDateTime(v, Inv).TimeOfDay;
                    w.Write((byte)TimeLen); WriteTime(w, ts.Ticks); return;
                case 0x24:
                    w.Write((byte)16); w.Write((v is Guid g ? g : new Guid(v.ToString())).ToByteArray()); return;
            }
            throw new NotSupportedException("cannot write TDS type " + Type);
        }

        private int TimeLen => Scale <= 2 ? 3 : Scale <= 4 ? 4 : 5;

        private void WriteTime(BinaryWriter w, long ticks)
        {
            for (int s = Scale; s < 7; s++) ticks /= 10;
            for (int i = 0; i < TimeLen; i++) w.Write((byte)(ticks >> (8 * i)));
        }

        private static void WriteDays(BinaryWriter w, DateTime d)
        {
            int days = (int)(d.Date - new DateTime(1, 1, 1)).TotalDays;
            w.Write((byte)days); w.Write((byte)(days >> 8)); w.Write((byte)(days >> 16));
        }

        /// <summary>The 16 magnitude bytes of a decimal scaled to the given scale.</summary>
        private static byte[] BitsOf(decimal d, int scale)
        {
            var big = new System.Numerics.BigInteger(decimal.Truncate(Math.Abs(d)));
            var frac = Math.Abs(d) - decimal.Truncate(Math.Abs(d));
            for (int i = 0; i < scale; i++) { frac *= 10; big = big * 10 + (int)decimal.Truncate(frac); frac -= decimal.Truncate(frac); }
            var raw = big.ToByteArray();
            var r = new byte[16];
            Buffer.BlockCopy(raw, 0, r, 0, Math.Min(16, raw.Length));
            return r;
        }

        private static readonly IFormatProvider Inv = System.Globalization.CultureInfo.InvariantCulture;

        public static string ToText(object v)
        {
            switch (v)
            {
                case string s: return s;
                case byte[] b: return Encoding.UTF8.GetString(b);
                case DateTime d: return d.ToString("yyyy-MM-dd HH:mm:ss.fff", System.Globalization.CultureInfo.InvariantCulture);
                case IFormattable f: return f.ToString(null, System.Globalization.CultureInfo.InvariantCulture);
                default: return v.ToString();
            }
        }

        private static byte[] ToBytes(object v) => v is byte[] b ? b : v is Guid g ? g.ToByteArray() : Encoding.UTF8.GetBytes(ToText(v));
    }

    /// <summary>Writes the tokens of a response into one buffer.</summary>
    internal sealed class TokenWriter
    {
        public readonly MemoryStream Buf = new MemoryStream();
        public readonly BinaryWriter W;
        private long _lastDone = -1;

        public TokenWriter() { W = new BinaryWriter(Buf, Encoding.Unicode); }

        public void BVarchar(string s) { s ??= ""; if (s.Length > 255) s = s.Substring(0, 255); W.Write((byte)s.Length); W.Write(Encoding.Unicode.GetBytes(s)); }
        public void UsVarchar(string s) { s ??= ""; if (s.Length > 32767) s = s.Substring(0, 32767); W.Write((ushort)s.Length); W.Write(Encoding.Unicode.GetBytes(s)); }

        public void EnvChange(byte type, byte[] newVal, byte[] oldVal)
        {
            W.Write((byte)0xE3); W.Write((ushort)(3 + newVal.Length + oldVal.Length));
            W.Write(type); W.Write((byte)newVal.Length); W.Write(newVal); W.Write((byte)oldVal.Length); W.Write(oldVal);
        }

        public void EnvChange(byte type, string newVal, string oldVal)
        {
            W.Write((byte)0xE3); W.Write((ushort)(3 + 2 * newVal.Length + 2 * oldVal.Length));
            W.Write(type); BVarchar(newVal); BVarchar(oldVal);
        }

        /// <summary>A DONE, DONEPROC or DONEINPROC token; every one but the last of a response is marked "more".</summary>
        public void Done(byte token, ushort status, ushort cmd, long count)
        {
            _lastDone = Buf.Position;
            W.Write(token); W.Write((ushort)(status | 1)); W.Write(cmd); W.Write(count);
        }

        public void Error(int number, byte cls, string message, bool info = false)
        {
            var body = new MemoryStream();
            var bw = new BinaryWriter(body, Encoding.Unicode);
            // The state byte is always 1 here, whatever the error, while SQL Server sends the
            // state that goes with the error.
            bw.Write(number); bw.Write((byte)1); bw.Write(cls);
            message ??= ""; bw.Write((ushort)message.Length); bw.Write(Encoding.Unicode.GetBytes(message));
            // The server name and procedure name are always empty and the line number is always 1,
            // where SQL Server reports the real ones for the failing statement.
            bw.Write((byte)0); bw.Write((byte)0); bw.Write(1);
            W.Write((byte)(info ? 0xAB : 0xAA)); W.Write((ushort)body.Length); W.Write(body.ToArray());
        }

        /// <summary>The response, with "more" taken off its last DONE token.</summary>
        public byte[] Finish(byte doneToken)
        {
            if (_lastDone < 0 || Buf.Length > _lastDone + 13) Done(doneToken, 0, 0, 0);
            var b = Buf.ToArray();
            b[_lastDone + 1] &= 0xFE;
            return b;
        }
    }
}
