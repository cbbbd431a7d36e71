// Stand-in for SQL Server: one client connection speaking TDS 7.4 (PRELOGIN, LOGIN7, SQL batch, RPC,
// transaction manager requests, ATTENTION and the reset-connection flag of pooled connections).
using System;
using System.Collections.Generic;
using System.IO;
using System.Net.Sockets;
using System.Text;

namespace SqlServerStandIn
{
    public sealed class TdsConnection
    {
        readonly NetworkStream stream;
        readonly Session session;
        readonly int spid;
        int packetSize = 4096;

        public TdsConnection(TcpClient client, Server server, int spid)
        {
            stream = client.GetStream();
            this.spid = spid;
            session = new Session(server, spid);
        }

        public void Run()
        {
            try
            {
                while (true)
                {
                    byte type, status;
                    byte[] msg = ReadMessage(out type, out status);
                    if (msg == null) return;
                    if ((status & 0x08) != 0) session.Reset(); else if ((status & 0x10) != 0) session.Reset(keepTransaction: true);
                    session.Running = true;
                    switch (type)
                    {
                        case 0x12: PreLogin(); break;
                        case 0x10: Login(msg); break;
                        case 0x01: Batch(msg); break;
                        case 0x03: Rpc(msg); break;
                        case 0x0E: TransactionManager(msg); break;
                        // Messages are read and run one at a time. An ATTENTION sent while a batch
                        // runs is therefore read only after that batch has finished, and it
                        // cancels nothing; SQL Server stops the running request.
                        case 0x06:
                        {
                            var tw = new TokenWriter();
                            tw.Attention();
                            Send(0x04, tw.Finish());
                            break;
                        }
                        default:
                            Log.Write(spid, "unknown packet type " + type);
                            return;
                    }
                    session.Running = false;
                }
            }
            finally
            {
                session.Dispose();
            }
        }

        // ---- packets ----

        byte[] ReadMessage(out byte type, out byte firstStatus)
        {
            var ms = new MemoryStream();
            type = 0; firstStatus = 0;
            bool first = true;
            var header = new byte[8];
            while (true)
            {
                if (!ReadExact(header, 8)) return null;
                if (first) { type = header[0]; firstStatus = header[1]; first = false; }
                int len = (header[2] << 8) | header[3];
                var body = new byte[len - 8];
                if (!ReadExact(body, body.Length)) return null;
                ms.Write(body, 0, body.Length);
                if ((header[1] & 0x01) != 0) break;
            }
            return ms.ToArray();
        }

        bool ReadExact(byte[] buf, int n)
        {
            int pos = 0;
            while (pos < n)
            {
                int r = stream.Read(buf, pos, n - pos);
                if (r <= 0) return false;
                pos += r;
            }
            return true;
        }

        void Send(byte type, byte[] payload)
        {
            int max = packetSize - 8;
            int pos = 0;
            byte id = 1;
            do
            {
                int n = Math.Min(max, payload.Length - pos);
                bool last = pos + n >= payload.Length;
                var pkt = new byte[n + 8];
                pkt[0] = type; pkt[1] = (byte)(last ? 1 : 0);
                pkt[2] = (byte)((n + 8) >> 8); pkt[3] = (byte)(n + 8);
                pkt[4] = (byte)(spid >> 8); pkt[5] = (byte)spid; pkt[6] = id++; pkt[7] = 0;
                Buffer.BlockCopy(payload, pos, pkt, 8, n);
                stream.Write(pkt, 0, pkt.Length);
                pos += n;
            } while (pos < payload.Length);
            stream.Flush();
        }

        // ---- login ----

        void PreLogin()
        {
            // VERSION, ENCRYPTION (not supported), INSTOPT, THREADID, MARS
            var opts = new List<(byte, byte[])>
            {
                (0, new byte[] { 15, 0, 0x10, 0x00, 0, 0 }),
                (1, new byte[] { 0x02 }),
                (2, new byte[] { 0 }),
                (3, new byte[0]),
                (4, new byte[] { 0 }),
            };
            int headerLen = opts.Count * 5 + 1;
            var ms = new MemoryStream();
            int offset = headerLen;
            // The PRELOGIN reply is the same whatever the client sent. A client that requires
            // encryption cannot connect here, whereas SQL Server negotiates TLS.
            foreach (var (tok, data) in opts)
            {
                ms.WriteByte(tok);
                ms.WriteByte((byte)(offset >> 8)); ms.WriteByte((byte)offset);
                ms.WriteByte((byte)(data.Length >> 8)); ms.WriteByte((byte)data.Length);
                offset += data.Length;
            }
            ms.WriteByte(0xFF);
            foreach (var (_, data) in opts) ms.Write(data, 0, data.Length);
            Send(0x04, ms.ToArray());
        }

        void Login(byte[] msg)
        {
            int requested = BitConverter.ToInt32(msg, 8);
            string Field(int at)
            {
                int off = BitConverter.ToUInt16(msg, at), len = BitConverter.ToUInt16(msg, at + 2);
                return len == 0 ? "" : Encoding.Unicode.GetString(msg, off, len * 2);
            }
            // No password is read or checked, so any user name is accepted. An empty database
            // falls to master, not to the login's default database as in SQL Server.
            string user = Field(40), app = Field(48), database = Field(68);
            Log.Write(spid, "login user=" + user + " app=" + app + " database=" + database);
            var tw = new TokenWriter();
            try
            {
                session.Login(string.IsNullOrEmpty(database) ? "master" : database);
            }
            catch (TsqlException e)
            {
                tw.Error(e);
                Send(0x04, tw.Finish());
                return;
            }
            tw.EnvDatabase(session.Database, "master");
            tw.EnvBytes(7, TokenWriter.Collation, new byte[0]);
            tw.EnvString(2, "us_english", "");
            tw.Info("Changed language setting to us_english.", 5703);
            tw.LoginAck();
            if (requested >= 512 && requested <= 32767) packetSize = requested;
            tw.EnvString(4, packetSize.ToString(), "4096");
            Send(0x04, tw.Finish());
        }

        // ---- requests ----

        static int SkipAllHeaders(byte[] msg)
        {
            if (msg.Length < 4) return 0;
            int total = BitConverter.ToInt32(msg, 0);
            // ALL_HEADERS is present in TDS 7.2+; its length counts itself.
            return total >= 4 && total <= msg.Length ? total : 0;
        }

        void Batch(byte[] msg)
        {
            int start = SkipAllHeaders(msg);
            string text = Encoding.Unicode.GetString(msg, start, msg.Length - start);
            var tw = new TokenWriter();
            session.ExecuteBatch(text, null, tw);
            Send(0x04, tw.Finish());
        }

        void TransactionManager(byte[] msg)
        {
            int pos = SkipAllHeaders(msg);
            int req = BitConverter.ToUInt16(msg, pos);
            var tw = new TokenWriter();
            try
            {
                switch (req)
                {
                    case 5: session.BeginTransaction(tw); break;
                    case 7: session.CommitTransaction(tw); break;
                    case 8: session.RollbackTransaction(tw); break;
                    // SQL Server sets a savepoint for this request, but here it does nothing. The
                    // requests' own fields are not read: the isolation level and name of a begin,
                    // or the begin-new-transaction flag of a commit or rollback.
                    case 9: break; // save point
                    default: throw new TsqlException(8500, "Distributed transactions are not supported by this stand-in.");
                }
                tw.Done(0, false);
            }
            catch (TsqlException e)
            {
                tw.Error(e);
            }
            Send(0x04, tw.Finish());
        }

        void Rpc(byte[] msg)
        {
            var r = new TdsReader(msg, SkipAllHeaders(msg));
            var tw = new TokenWriter(true);
            // a request may hold several RPCs, split by a batch flag: each runs in turn and ends with its RETURNSTATUS
            // and DONEPROC
            while (true)
            {
                string proc;
                var pars = new List<RpcParam>();
                try
                {
                    int nameLen = r.UShort();
                    if (nameLen == 0xFFFF)
                    {
                        int id = r.UShort();
                        proc = id == 10 ? "sp_executesql" : id == 12 ? "sp_prepexec" : "proc#" + id;
                    }
                    else proc = r.Chars(nameLen);
                    // SQL Server honours these flags (with recompile, no metadata), but here they
                    // are read and ignored.
                    r.UShort(); // option flags
                    while (r.Pos < r.Length)
                    {
                        byte b = r.Peek();
                        if (b == 0x80 || b == 0xFF) break;
                        pars.Add(r.Param());
                    }
                }
                catch (TsqlException e)
                {
                    tw.Error(e);
                    tw.Done(0, false);
                    break;
                }
                try
                {
                    session.ExecuteRpc(proc, pars, tw);
                }
                catch (TsqlException e)
                {
                    tw.Error(e);
                    tw.Done(0, false);
                }
                if (r.Pos >= r.Length) break;
                r.Byte();
                tw.EndProc();
            }
            Send(0x04, tw.Finish());
        }
    }

    public sealed class RpcParam
    {
        public string Name;
        public bool Output;
        public SqlType Type;
        public object Value;   // .NET value or DBNull
    }

    /// <summary>Reads RPC parameters (TYPE_INFO + value) from a request.</summary>
    public sealed class TdsReader
    {
        readonly byte[] b;
        public int Pos;
        public int Length { get { return b.Length; } }

        public TdsReader(byte[] buf, int pos) { b = buf; Pos = pos; }

        public byte Peek() { return b[Pos]; }
        public byte Byte() { return b[Pos++]; }
        public int UShort() { int v = BitConverter.ToUInt16(b, Pos); Pos += 2; return v; }
        public int Int() { int v = BitConverter.ToInt32(b, Pos); Pos += 4; return v; }
        public long Long() { long v = BitConverter.ToInt64(b, Pos); Pos += 8; return v; }
        public byte[] Bytes(int n) { var r = new byte[n]; Buffer.BlockCopy(b, Pos, r, 0, n); Pos += n; return r; }
        public string Chars(int n) { string s = Encoding.Unicode.GetString(b, Pos, n * 2); Pos += n * 2; return s; }

        public RpcParam Param()
        {
            var p = new RpcParam();
            int nl = Byte();
            p.Name = Chars(nl);
            p.Output = (Byte() & 1) != 0;
            byte t = Byte();
            int maxLen = 0; byte prec = 0, scale = 0;
            bool unicode = false;
            switch (t)
            {
                case 0x1F: p.Value = DBNull.Value; p.Type = SqlType.Int; return p;
                case 0x30: p.Type = new SqlType("tinyint"); p.Value = (long)Byte(); return p;
                case 0x32: p.Type = SqlType.Bit; p.Value = Byte() != 0; return p;
                case 0x34: p.Type = new SqlType("smallint"); p.Value = (long)BitConverter.ToInt16(Bytes(2), 0); return p;
                case 0x38: p.Type = SqlType.Int; p.Value = (long)Int(); return p;
                case 0x7F: p.Type = SqlType.BigInt; p.Value = Long(); return p;
                case 0x3B: p.Type = new SqlType("real"); p.Value = (double)BitConverter.ToSingle(Bytes(4), 0); return p;
                case 0x3E: p.Type = SqlType.Float; p.Value = BitConverter.ToDouble(Bytes(8), 0); return p;
                case 0x3C: p.Type = SqlType.Money; p.Value = Money(8); return p;
                case 0x7A: p.Type = new SqlType("smallmoney"); p.Value = Money(4); return p;
                case 0x3D: p.Type = SqlType.DateTime; p.Value = DateTimeValue(8); return p;
                case 0x3A: p.Type = new SqlType("smalldatetime"); p.Value = DateTimeValue(4); return p;
                case 0x26: case 0x68: case 0x6D: case 0x6E: case 0x6F: case 0x24:
                {
                    maxLen = Byte();
                    int len = Byte();
                    switch (t)
                    {
                        case 0x26:
                            p.Type = maxLen == 1 ? new SqlType("tinyint") : maxLen == 2 ? new SqlType("smallint") : maxLen == 4 ? SqlType.Int : SqlType.BigInt;
                            p.Value = len == 0 ? DBNull.Value : len == 1 ? Byte() : len == 2 ? (long)BitConverter.ToInt16(Bytes(2), 0) : len == 4 ? (long)Int() : (object)Long();
                            if (p.Value is byte by) p.Value = (long)by;
                            break;
                        case 0x68: p.Type = SqlType.Bit; p.Value = len == 0 ? DBNull.Value : (object)(Byte() != 0); break;
                        case 0x6D:
                            p.Type = maxLen == 4 ? new SqlType("real") : SqlType.Float;
                            p.Value = len == 0 ? DBNull.Value : len == 4 ? (double)BitConverter.ToSingle(Bytes(4), 0) : (object)BitConverter.ToDouble(Bytes(8), 0);
                            break;
                        case 0x6E: p.Type = maxLen == 4 ? new SqlType("smallmoney") : SqlType.Money; p.Value = len == 0 ? DBNull.Value : (object)Money(len); break;
                        case 0x6F: p.Type = maxLen == 4 ? new SqlType("smalldatetime") : SqlType.DateTime; p.Value = len == 0 ? DBNull.Value : (object)DateTimeValue(len); break;
                        case 0x24: p.Type = SqlType.UniqueIdentifier; p.Value = len == 0 ? DBNull.Value : (object)new Guid(Bytes(16)); break;
                    }
                    return p;
                }
                case 0x6A: case 0x6C: case 0x37: case 0x3F:
                {
                    maxLen = Byte(); prec = Byte(); scale = Byte();
                    p.Type = SqlType.Decimal(prec, scale);
                    int len = Byte();
                    if (len == 0) { p.Value = DBNull.Value; return p; }
                    byte sign = Byte();
                    var mag = Bytes(len - 1);
                    var big = new System.Numerics.BigInteger(mag, isUnsigned: true);
                    // System.Decimal holds 28 to 29 digits. A value beyond that, which SQL
                    // Server's decimal(38) accepts, makes this cast throw OverflowException.
                    decimal d = (decimal)big;
                    for (int i = 0; i < scale; i++) d /= 10;
                    p.Value = sign == 0 ? -d : d;
                    return p;
                }
                case 0x28:
                {
                    p.Type = new SqlType("date");
                    int len = Byte();
                    p.Value = len == 0 ? DBNull.Value : (object)new DateTime(Read3() * TimeSpan.TicksPerDay);
                    return p;
                }
                case 0x29: case 0x2A: case 0x2B:
                {
                    scale = Byte();
                    p.Type = new SqlType(t == 0x29 ? "time" : t == 0x2A ? "datetime2" : "datetimeoffset", 0, 0, scale);
                    int len = Byte();
                    if (len == 0) { p.Value = DBNull.Value; return p; }
                    int tl = scale <= 2 ? 3 : scale <= 4 ? 4 : 5;
                    long units = 0;
                    var tb = Bytes(tl);
                    for (int i = tl - 1; i >= 0; i--) units = (units << 8) | tb[i];
                    for (int i = scale; i < 7; i++) units *= 10;
                    if (t == 0x29) { p.Value = new TimeSpan(units); return p; }
                    long days = Read3();
                    var dt = new DateTime(days * TimeSpan.TicksPerDay + units);
                    // TDS sends a datetimeoffset as a UTC time plus an offset in minutes. Here the
                    // offset is added and then dropped, so the value is the local clock time as a
                    // DateTime, and the offset SQL Server keeps is lost.
                    if (t == 0x2B) { int off = BitConverter.ToInt16(Bytes(2), 0); dt = dt.AddMinutes(off); }
                    p.Value = dt;
                    return p;
                }
                case 0xE7: case 0xEF: unicode = true; goto case 0xA7;
                case 0xA7: case 0xAF:
                {
                    maxLen = UShort();
                    Bytes(5); // collation
                    bool isVar = t == 0xE7 || t == 0xA7;
                    p.Type = new SqlType((unicode ? "n" : "") + (isVar ? "varchar" : "char"), maxLen == 0xFFFF ? -1 : unicode ? maxLen / 2 : maxLen);
                    byte[] data = maxLen == 0xFFFF ? Plp() : VarLen();
                    // Non-Unicode text is decoded with code page 1252, whatever the five collation
                    // bytes say. SQL Server uses the collation's code page.
                    p.Value = data == null ? DBNull.Value : (object)(unicode ? Encoding.Unicode.GetString(data) : Encoding.GetEncoding(1252).GetString(data));
                    return p;
                }
                case 0xA5: case 0xAD:
                {
                    maxLen = UShort();
                    p.Type = new SqlType(t == 0xA5 ? "varbinary" : "binary", maxLen == 0xFFFF ? -1 : maxLen);
                    byte[] data = maxLen == 0xFFFF ? Plp() : VarLen();
                    p.Value = data == null ? DBNull.Value : (object)data;
                    return p;
                }
                case 0x23: case 0x63: case 0x22:
                {
                    Int();
                    if (t != 0x22) Bytes(5);
                    int len = Int();
                    p.Type = new SqlType(t == 0x23 ? "text" : t == 0x63 ? "ntext" : "image");
                    if (len == -1) { p.Value = DBNull.Value; return p; }
                    var data = Bytes(len);
                    p.Value = t == 0x22 ? data : t == 0x63 ? Encoding.Unicode.GetString(data) : (object)Encoding.GetEncoding(1252).GetString(data);
                    return p;
                }
                case 0xF1:
                {
                    if (Byte() != 0) { Chars(Byte()); Chars(Byte()); Chars(UShort()); }
                    p.Type = new SqlType("xml");
                    var data = Plp();
                    p.Value = data == null ? DBNull.Value : (object)Encoding.Unicode.GetString(data);
                    return p;
                }
            }
            // Types this switch does not name end here with error 8009 instead of being read.
            // Examples are SQL Server's sql_variant, user-defined types and table-valued
            // parameters.
            throw new TsqlException(8009, "The incoming TDS RPC parameter type 0x" + t.ToString("X2") + " is not supported by this stand-in.");
        }

        long Read3() { long v = b[Pos] | (b[Pos + 1] << 8) | (b[Pos + 2] << 16); Pos += 3; return v; }

        byte[] VarLen()
        {
            int len = UShort();
            if (len == 0xFFFF) return null;
            return Bytes(len);
        }

        byte[] Plp()
        {
            ulong total = (ulong)Long();
            if (total == ulong.MaxValue) return null;
            var ms = new MemoryStream();
            while (true)
            {
                int chunk = Int();
                if (chunk == 0) break;
                ms.Write(b, Pos, chunk); Pos += chunk;
            }
            return ms.ToArray();
        }

        decimal Money(int len)
        {
            if (len == 4) return Int() / 10000m;
            long hi = Int();
            long lo = (uint)Int();
            return ((hi << 32) | lo) / 10000m;
        }

        DateTime DateTimeValue(int len)
        {
            var b1900 = new DateTime(1900, 1, 1);
            if (len == 4)
            {
                int days = UShort(), mins = UShort();
                return b1900.AddDays(days).AddMinutes(mins);
            }
            int d = Int();
            uint ticks = (uint)Int();
            return b1900.AddDays(d).AddTicks((long)Math.Round(ticks * TimeSpan.TicksPerSecond / 300.0));
        }
    }
}
