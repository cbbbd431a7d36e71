// Stand-in for SQL Server: writes the TDS 7.4 response tokens (results, DONE, ERROR, ENVCHANGE ...).
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Numerics;
using System.Text;

namespace SqlServerStandIn
{
    /// <summary>What the engine hands back while it runs a request.</summary>
    public interface IOutput
    {
        void ResultSet(List<ResultColumn> columns, List<object[]> rows);
        void Done(long count, bool hasCount, ushort curCmd = 0xC1);
        void Error(TsqlException error);
        void Info(string text, int number = 0);
        void EnvDatabase(string newDb, string oldDb);
        void EnvTransaction(byte type, byte[] newValue, byte[] oldValue);
    }

    public sealed class TokenWriter : IOutput
    {
        /// <summary>
        /// Every character column is described with this one collation, and char, varchar and text
        /// data is always encoded with code page 1252. SQL Server sends each column's own collation
        /// and encodes non-Unicode data with that collation's code page.
        /// </summary>
        public static readonly byte[] Collation = { 0x09, 0x04, 0xD0, 0x00, 0x34 };
        static Encoding Ansi;

        readonly MemoryStream ms = new MemoryStream();
        readonly BinaryWriter w;
        readonly bool inProc;
        bool pendingDone;
        ushort pendingStatus;
        long pendingCount;
        ushort pendingCmd;
        bool errorPending;
        public bool AnyError;
        /// <summary>The RETURNSTATUS of the RPC being answered.</summary>
        public int ReturnStatus;

        public TokenWriter(bool inProc = false)
        {
            w = new BinaryWriter(ms, Encoding.Unicode);
            this.inProc = inProc;
            if (Ansi == null) Ansi = Encoding.GetEncoding(1252);
        }

        void FlushDone(bool more)
        {
            if (!pendingDone) return;
            pendingDone = false;
            ushort status = pendingStatus;
            if (more) status |= 0x01;
            w.Write(inProc ? (byte)0xFF : (byte)0xFD);
            w.Write(status);
            w.Write(pendingCmd);
            w.Write(pendingCount);
        }

        public void Done(long count, bool hasCount, ushort curCmd = 0xC1)
        {
            FlushDone(true);
            pendingDone = true;
            pendingCmd = curCmd;
            pendingStatus = (ushort)((hasCount ? 0x10 : 0) | (errorPending ? 0x02 : 0));
            pendingCount = hasCount ? count : 0;
            errorPending = false;
        }

        /// <summary>Acknowledges an ATTENTION: the response is one DONE with the ATTN flag.</summary>
        public void Attention()
        {
            pendingDone = true; pendingStatus = 0x20; pendingCmd = 0; pendingCount = 0;
        }

        /// <summary>Closes the response: the last DONE loses its MORE flag (RPCs end with RETURNSTATUS and DONEPROC).</summary>
        public byte[] Finish()
        {
            if (inProc)
            {
                FlushDone(true);
                w.Write((byte)0x79); w.Write(ReturnStatus);
                w.Write((byte)0xFE); w.Write((ushort)(AnyError ? 0x02 : 0)); w.Write((ushort)0xE0); w.Write(0L);
            }
            else
            {
                if (!pendingDone || errorPending) Done(0, false);
                FlushDone(false);
            }
            w.Flush();
            return ms.ToArray();
        }

        /// <summary>Ends one RPC of a request that holds several, with its RETURNSTATUS and a DONEPROC that more follows.</summary>
        public void EndProc()
        {
            FlushDone(true);
            w.Write((byte)0x79); w.Write(ReturnStatus);
            w.Write((byte)0xFE); w.Write((ushort)(0x01 | (AnyError ? 0x02 : 0))); w.Write((ushort)0xE0); w.Write(0L);
            ReturnStatus = 0;
            AnyError = false;
        }

        public void Error(TsqlException e)
        {
            FlushDone(true);
            WriteMessage(0xAA, e.Number, e.State, e.Class, e.Message);
            errorPending = true;
            AnyError = true;
        }

        public void Info(string text, int number = 0)
        {
            FlushDone(true);
            WriteMessage(0xAB, number, 1, 0, text);
        }

        void WriteMessage(byte token, int number, byte state, byte cls, string text)
        {
            var body = new MemoryStream();
            var b = new BinaryWriter(body, Encoding.Unicode);
            b.Write(number); b.Write(state); b.Write(cls);
            if (text.Length > 4000) text = text.Substring(0, 4000);
            b.Write((ushort)text.Length); b.Write(Encoding.Unicode.GetBytes(text));
            BVarChar(b, "SQLSTANDIN");
            BVarChar(b, "");
            b.Write(1);
            b.Flush();
            w.Write(token); w.Write((ushort)body.Length); w.Write(body.ToArray());
        }

        static void BVarChar(BinaryWriter b, string s)
        {
            if (s.Length > 255) s = s.Substring(0, 255);
            b.Write((byte)s.Length); b.Write(Encoding.Unicode.GetBytes(s));
        }

        public void EnvDatabase(string newDb, string oldDb)
        {
            FlushDone(true);
            EnvString(1, newDb, oldDb);
            WriteMessage(0xAB, 5701, 2, 0, "Changed database context to '" + newDb + "'.");
        }

        public void EnvString(byte type, string newVal, string oldVal)
        {
            var body = new MemoryStream();
            var b = new BinaryWriter(body, Encoding.Unicode);
            b.Write(type); BVarChar(b, newVal); BVarChar(b, oldVal); b.Flush();
            w.Write((byte)0xE3); w.Write((ushort)body.Length); w.Write(body.ToArray());
        }

        public void EnvTransaction(byte type, byte[] newValue, byte[] oldValue)
        {
            FlushDone(true);
            EnvBytes(type, newValue, oldValue);
        }

        public void EnvBytes(byte type, byte[] newVal, byte[] oldVal)
        {
            int len = 1 + 1 + newVal.Length + 1 + oldVal.Length;
            w.Write((byte)0xE3); w.Write((ushort)len); w.Write(type);
            w.Write((byte)newVal.Length); w.Write(newVal);
            w.Write((byte)oldVal.Length); w.Write(oldVal);
        }

        public void LoginAck()
        {
            var body = new MemoryStream();
            var b = new BinaryWriter(body, Encoding.Unicode);
            b.Write((byte)1);
            // The login acknowledgement always reports the same interface and program version,
            // whatever the client's login asked for. SQL Server answers with the TDS version it
            // agreed on for that client and with its own build.
            b.Write(new byte[] { 0x74, 0x00, 0x00, 0x04 });
            BVarChar(b, "Microsoft SQL Server");
            b.Write(new byte[] { 15, 0, 0x10, 0x00 });
            b.Flush();
            w.Write((byte)0xAD); w.Write((ushort)body.Length); w.Write(body.ToArray());
        }

        public void ResultSet(List<ResultColumn> columns, List<object[]> rows)
        {
            FlushDone(true);
            w.Write((byte)0x81);
            w.Write((ushort)columns.Count);
            foreach (var c in columns)
            {
                w.Write(0);                 // user type
                // Every column gets these same flags here. SQL Server sends each column's own
                // nullability and other flags.
                w.Write((ushort)0x0009);    // nullable, updatable unknown
                WriteTypeInfo(c.Type);
                BVarChar(w, c.Name ?? "");
            }
            foreach (var row in rows)
            {
                w.Write((byte)0xD1);
                for (int i = 0; i < columns.Count; i++)
                    WriteValue(columns[i].Type, row[i]);
            }
        }

        // ---- types ----

        static bool IsPlp(SqlType t)
        {
            return t.Length < 0 && (t.Name == "varchar" || t.Name == "nvarchar" || t.Name == "varbinary");
        }

        void WriteTypeInfo(SqlType t)
        {
            switch (t.Name)
            {
                case "tinyint": w.Write((byte)0x26); w.Write((byte)1); break;
                case "smallint": w.Write((byte)0x26); w.Write((byte)2); break;
                case "int": w.Write((byte)0x26); w.Write((byte)4); break;
                case "bigint": w.Write((byte)0x26); w.Write((byte)8); break;
                case "bit": w.Write((byte)0x68); w.Write((byte)1); break;
                case "float": w.Write((byte)0x6D); w.Write((byte)8); break;
                case "real": w.Write((byte)0x6D); w.Write((byte)4); break;
                case "money": w.Write((byte)0x6E); w.Write((byte)8); break;
                case "smallmoney": w.Write((byte)0x6E); w.Write((byte)4); break;
                case "datetime": w.Write((byte)0x6F); w.Write((byte)8); break;
                case "smalldatetime": w.Write((byte)0x6F); w.Write((byte)4); break;
                case "decimal": case "numeric":
                    w.Write(t.Name == "decimal" ? (byte)0x6A : (byte)0x6C);
                    w.Write((byte)DecimalLength(t.Precision)); w.Write((byte)t.Precision); w.Write((byte)t.Scale);
                    break;
                case "date": w.Write((byte)0x28); break;
                case "time": w.Write((byte)0x29); w.Write((byte)t.Scale); break;
                case "datetime2": w.Write((byte)0x2A); w.Write((byte)t.Scale); break;
                case "datetimeoffset": w.Write((byte)0x2B); w.Write((byte)t.Scale); break;
                case "uniqueidentifier": w.Write((byte)0x24); w.Write((byte)16); break;
                case "varchar": case "char":
                    w.Write(t.Name == "varchar" ? (byte)0xA7 : (byte)0xAF);
                    w.Write(t.Length < 0 ? (ushort)0xFFFF : (ushort)Math.Min(8000, Math.Max(1, t.Length)));
                    w.Write(Collation);
                    break;
                case "nvarchar": case "nchar":
                    w.Write(t.Name == "nvarchar" ? (byte)0xE7 : (byte)0xEF);
                    w.Write(t.Length < 0 ? (ushort)0xFFFF : (ushort)Math.Min(8000, Math.Max(2, t.Length * 2)));
                    w.Write(Collation);
                    break;
                case "varbinary": case "binary": case "timestamp":
                    w.Write(t.Name == "varbinary" ? (byte)0xA5 : (byte)0xAD);
                    w.Write(t.Length < 0 ? (ushort)0xFFFF : (ushort)Math.Min(8000, Math.Max(1, t.Name == "timestamp" ? 8 : t.Length)));
                    break;
                case "text": case "ntext": case "image":
                    w.Write(t.Name == "text" ? (byte)0x23 : t.Name == "ntext" ? (byte)0x63 : (byte)0x22);
                    w.Write(0x7FFFFFFF);
                    if (t.Name != "image") w.Write(Collation);
                    w.Write((byte)0);     // no table name parts
                    break;
                default:
                    throw new InvalidOperationException("no TDS type for " + t);
            }
        }

        static int DecimalLength(int precision)
        {
            if (precision <= 9) return 5;
            if (precision <= 19) return 9;
            if (precision <= 28) return 13;
            return 17;
        }

        static readonly DateTime Base1900 = new DateTime(1900, 1, 1);

        void WriteValue(SqlType t, object v)
        {
            bool isNull = v == null || v is DBNull;
            switch (t.Name)
            {
                case "tinyint": case "smallint": case "int": case "bigint":
                {
                    int len = t.Name == "tinyint" ? 1 : t.Name == "smallint" ? 2 : t.Name == "int" ? 4 : 8;
                    if (isNull) { w.Write((byte)0); return; }
                    long x = Values.ToInt64(v);
                    w.Write((byte)len);
                    if (len == 1) w.Write((byte)x); else if (len == 2) w.Write((short)x); else if (len == 4) w.Write((int)x); else w.Write(x);
                    return;
                }
                case "bit":
                    if (isNull) { w.Write((byte)0); return; }
                    w.Write((byte)1); w.Write(Values.ToBool(v) ? (byte)1 : (byte)0); return;
                case "float":
                    if (isNull) { w.Write((byte)0); return; }
                    w.Write((byte)8); w.Write(Values.ToDouble(v)); return;
                case "real":
                    if (isNull) { w.Write((byte)0); return; }
                    w.Write((byte)4); w.Write((float)Values.ToDouble(v)); return;
                case "money": case "smallmoney":
                {
                    if (isNull) { w.Write((byte)0); return; }
                    decimal d = Math.Round(Values.ToDecimal(v), 4, MidpointRounding.AwayFromZero);
                    long units = (long)(d * 10000m);
                    if (t.Name == "money") { w.Write((byte)8); w.Write((int)(units >> 32)); w.Write((uint)(units & 0xFFFFFFFF)); }
                    else { w.Write((byte)4); w.Write((int)units); }
                    return;
                }
                case "datetime": case "smalldatetime":
                {
                    if (isNull) { w.Write((byte)0); return; }
                    DateTime d = Values.ToDateTime(v);
                    if (t.Name == "datetime")
                    {
                        int days = (int)Math.Floor((d.Date - Base1900).TotalDays);
                        long ticks = (long)Math.Round(d.TimeOfDay.Ticks / (double)TimeSpan.TicksPerSecond * 300.0);
                        if (ticks >= 25920000) { days++; ticks = 0; }
                        w.Write((byte)8); w.Write(days); w.Write((uint)ticks);
                    }
                    else
                    {
                        int minutes = (int)Math.Round(d.TimeOfDay.TotalMinutes);
                        int days = (int)(d.Date - Base1900).TotalDays;
                        if (minutes >= 1440) { days++; minutes = 0; }
                        w.Write((byte)4); w.Write((ushort)days); w.Write((ushort)minutes);
                    }
                    return;
                }
                case "decimal": case "numeric":
                {
                    if (isNull) { w.Write((byte)0); return; }
                    decimal d = Math.Round(Values.ToDecimal(v), t.Scale, MidpointRounding.AwayFromZero);
                    BigInteger units = new BigInteger(Math.Abs(d) * Pow10(t.Scale));
                    int len = DecimalLength(t.Precision);
                    w.Write((byte)len);
                    w.Write(d < 0 ? (byte)0 : (byte)1);
                    byte[] mag = units.ToByteArray();
                    var buf = new byte[len - 1];
                    Array.Copy(mag, buf, Math.Min(mag.Length, buf.Length));
                    w.Write(buf);
                    return;
                }
                case "date":
                    if (isNull) { w.Write((byte)0); return; }
                    w.Write((byte)3); Write3(Values.ToDateTime(v).Date.Ticks / TimeSpan.TicksPerDay); return;
                case "time":
                {
                    if (isNull) { w.Write((byte)0); return; }
                    var ts = Values.ToTimeSpan(v);
                    int tl = TimeLength(t.Scale);
                    w.Write((byte)tl); WriteTime(ts.Ticks, t.Scale, tl); return;
                }
                case "datetime2": case "datetimeoffset":
                {
                    if (isNull) { w.Write((byte)0); return; }
                    DateTime d = Values.ToDateTime(v);
                    int tl = TimeLength(t.Scale);
                    bool off = t.Name == "datetimeoffset";
                    w.Write((byte)(tl + 3 + (off ? 2 : 0)));
                    WriteTime(d.TimeOfDay.Ticks, t.Scale, tl);
                    Write3(d.Date.Ticks / TimeSpan.TicksPerDay);
                    // The offset is always written as zero, because the value reaches this code as
                    // a DateTime, which carries no offset. SQL Server sends the offset stored with
                    // each value.
                    if (off) w.Write((short)0);
                    return;
                }
                case "uniqueidentifier":
                    if (isNull) { w.Write((byte)0); return; }
                    w.Write((byte)16); w.Write(Values.ToGuid(v).ToByteArray()); return;
                case "varchar": case "char": case "nvarchar": case "nchar":
                {
                    bool uni = t.Name[0] == 'n';
                    if (isNull) { if (IsPlp(t)) w.Write(ulong.MaxValue); else w.Write((ushort)0xFFFF); return; }
                    string s = Values.ToStringValue(v);
                    if ((t.Name == "char" || t.Name == "nchar") && t.Length > 0 && s.Length < t.Length) s = s.PadRight(t.Length);
                    byte[] bytes = uni ? Encoding.Unicode.GetBytes(s) : Ansi.GetBytes(s);
                    if (IsPlp(t)) WritePlp(bytes);
                    else
                    {
                        int max = uni ? Math.Min(8000, Math.Max(2, t.Length * 2)) : Math.Min(8000, Math.Max(1, t.Length));
                        if (bytes.Length > max) Array.Resize(ref bytes, max);
                        w.Write((ushort)bytes.Length); w.Write(bytes);
                    }
                    return;
                }
                case "varbinary": case "binary": case "timestamp":
                {
                    if (isNull) { if (IsPlp(t)) w.Write(ulong.MaxValue); else w.Write((ushort)0xFFFF); return; }
                    byte[] bytes = Values.ToBytes(v);
                    if (IsPlp(t)) WritePlp(bytes);
                    else { w.Write((ushort)bytes.Length); w.Write(bytes); }
                    return;
                }
                case "text": case "ntext": case "image":
                {
                    if (isNull) { w.Write((byte)0); return; }
                    byte[] bytes = t.Name == "image" ? Values.ToBytes(v) : t.Name == "ntext" ? Encoding.Unicode.GetBytes(Values.ToStringValue(v)) : Ansi.GetBytes(Values.ToStringValue(v));
                    // The text pointer and timestamp are always all zero bytes here. SQL Server
                    // sends a real text pointer and timestamp for each non-null value.
                    w.Write((byte)16); w.Write(new byte[16]); w.Write(new byte[8]);
                    w.Write(bytes.Length); w.Write(bytes);
                    return;
                }
            }
            throw new InvalidOperationException("no TDS type for " + t);
        }

        void WritePlp(byte[] bytes)
        {
            w.Write((ulong)bytes.Length);
            int pos = 0;
            while (pos < bytes.Length)
            {
                int n = Math.Min(8000, bytes.Length - pos);
                w.Write(n); w.Write(bytes, pos, n); pos += n;
            }
            w.Write(0);
        }

        static decimal Pow10(int n) { decimal r = 1; for (int i = 0; i < n; i++) r *= 10; return r; }
        static int TimeLength(int scale) { return scale <= 2 ? 3 : scale <= 4 ? 4 : 5; }

        void Write3(long v) { w.Write((byte)(v & 0xFF)); w.Write((byte)((v >> 8) & 0xFF)); w.Write((byte)((v >> 16) & 0xFF)); }

        void WriteTime(long ticks, int scale, int len)
        {
            long units = ticks;
            for (int i = scale; i < 7; i++) units /= 10;
            for (int i = 0; i < len; i++) { w.Write((byte)(units & 0xFF)); units >>= 8; }
        }
    }
}
