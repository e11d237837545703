// Stand-in for Microsoft SQL Server's side of the TDS 7.4 protocol (the wire format of System.Data.SqlClient):
// PRELOGIN without encryption, LOGIN7, SQL batches, sp_executesql RPCs and attention; answers with column metadata,
// rows, row counts, errors and, under SET NO_BROWSETABLE ON, the TABNAME/COLINFO browse metadata.
using System;
using System.Collections.Generic;
using System.Data.SqlTypes;
using System.Globalization;
using System.IO;
using System.Net.Sockets;
using System.Text;
using MySqlConnector;

namespace SqlServerStandIn
{
    // Token stream of one response.
    sealed class W
    {
        public const byte BIT = 0x68, INT1 = 1, INT2 = 2, INT4 = 4, INT8 = 8, REAL = 0x3B, FLOAT = 0x3E, DEC = 0x6A, DATETIME = 0x6F, DATE = 0x28, TIME = 0x29,
            NVARCHAR = 0xE7, VARBINARY = 0xA5;
        static readonly byte[] Collation = { 0x09, 0x04, 0xD0, 0x00, 0x34 };   // SQL_Latin1_General_CP1_CI_AS
        public readonly MemoryStream M = new MemoryStream();

        public void B(int b) => M.WriteByte((byte)b);
        public void U16(int v) { B(v); B(v >> 8); }
        public void I32(int v) { U16(v); U16(v >> 16); }
        public void I64(long v) { I32((int)v); I32((int)(v >> 32)); }
        public void Bytes(byte[] b) => M.Write(b, 0, b.Length);
        public void BVar(string s) { B(s.Length); Bytes(Encoding.Unicode.GetBytes(s)); }
        public void UsVar(string s) { U16(s.Length); Bytes(Encoding.Unicode.GetBytes(s)); }

        void Tok(int token, Action<W> body) { var w = new W(); body(w); B(token); U16((int)w.M.Length); Bytes(w.M.ToArray()); }

        public void Done(byte token, int status, int cmd, long count) { B(token); U16(status); U16(cmd); I64(count); }
        public void Env(int type, string now, string was) => Tok(0xE3, w => { w.B(type); w.BVar(now); w.BVar(was ?? ""); });
        public void EnvCollation() => Tok(0xE3, w => { w.B(7); w.B(5); w.Bytes(Collation); w.B(0); });
        public void Error(int number, string msg, int cls = 16) => Tok(cls > 10 ? 0xAA : 0xAB, w =>
        {
            w.I32(number); w.B(1); w.B(cls); w.UsVar(msg.Length > 4000 ? msg.Substring(0, 4000) : msg); w.BVar("SqlServer"); w.BVar(""); w.I32(1);
        });
        public void LoginAck() => Tok(0xAD, w => { w.B(1); w.Bytes(new byte[] { 0x74, 0, 0, 4 }); w.BVar("Microsoft SQL Server"); w.Bytes(new byte[] { 11, 0, 0x0B, 0xB8 }); });

        public void ColMetadata(List<Col> cols)
        {
            B(0x81); U16(cols.Count);
            foreach (var c in cols)
            {
                I32(0);
                // updatability "unknown" (0x08) for table columns, as SQL Server sends it; identity and expressions read-only
                U16((c.Null ? 1 : 0) | (c.Expr || c.Ident ? 0 : 0x08) | (c.Ident ? 0x10 : 0) | (c.Expr ? 0x20 : 0));
                // A NOT NULL column of a fixed-size type is sent as that type, its values without a length
                if (!c.Null && Fixed(c.Ty) != 0) { B(Fixed(c.Ty)); BVar(c.Name); continue; }
                switch (c.Ty)
                {
                    case BIT: B(BIT); B(1); break;
                    case INT1: case INT2: case INT4: case INT8: B(0x26); B(c.Ty); break;
                    case REAL: B(0x6D); B(4); break;
                    case FLOAT: B(0x6D); B(8); break;
                    case DEC: B(DEC); B(17); B(c.Prec); B(c.Scale); break;
                    case DATETIME: B(DATETIME); B(8); break;
                    case DATE: B(DATE); break;
                    case TIME: B(TIME); B(7); break;
                    case NVARCHAR: B(NVARCHAR); U16(c.Max ? 0xFFFF : c.Size * 2); Bytes(Collation); break;
                    case VARBINARY: B(VARBINARY); U16(c.Max ? 0xFFFF : Math.Max(c.Size, 1)); break;
                }
                BVar(c.Name);
            }
        }

        static int Fixed(byte ty) => ty switch { INT1 => 0x30, INT2 => 0x34, INT4 => 0x38, INT8 => 0x7F, BIT => 0x32, REAL => 0x3B, FLOAT => 0x3E, DATETIME => 0x3D, _ => 0 };

        // The base tables and key columns that SqlCommandBuilder and FillSchema read.
        public void BrowseInfo(List<Col> cols, string catalog)
        {
            var tables = new List<(string, string)>();
            foreach (var c in cols) if (!c.Expr && !tables.Contains((c.Schema, c.Table))) tables.Add((c.Schema, c.Table));
            Tok(0xA4, w =>
            {
                foreach (var (s, t) in tables)
                {
                    if (catalog != "") { w.B(3); w.UsVar(catalog); } else w.B(2);
                    w.UsVar(s ?? ""); w.UsVar(t);
                }
            });
            Tok(0xA5, w =>
            {
                for (int i = 0; i < cols.Count; i++)
                {
                    var c = cols[i]; bool diff = !c.Expr && c.BaseName != c.Name;
                    w.B(i + 1); w.B(c.Expr ? 0 : tables.IndexOf((c.Schema, c.Table)) + 1);
                    w.B((c.Expr ? 0x04 : 0) | (c.Key ? 0x08 : 0) | (diff ? 0x20 : 0));
                    if (diff) w.BVar(c.BaseName);
                }
            });
        }

        public void Row(List<Col> cols, MySqlDataReader r)
        {
            B(0xD1);
            for (int i = 0; i < cols.Count; i++)
            {
                var c = cols[i]; object v = r.IsDBNull(i) ? null : r.GetValue(i);
                if (v is DateTime dt && dt == DateTime.MinValue) v = null;
                if (v == null && !c.Null && Fixed(c.Ty) != 0) throw new OverflowException("NULL in the NOT NULL column " + c.Name);
                if (v == null)
                {
                    if (c.Ty == NVARCHAR || c.Ty == VARBINARY) { if (c.Max) I64(-1); else U16(0xFFFF); } else B(0);
                    continue;
                }
                bool len = c.Null || Fixed(c.Ty) == 0;
                switch (c.Ty)
                {
                    case BIT: if (len) B(1); B(Convert.ToUInt64(v) != 0 ? 1 : 0); break;
                    case INT1: if (len) B(1); B(Convert.ToByte(v)); break;
                    case INT2: if (len) B(2); U16(Convert.ToInt16(v)); break;
                    case INT4: if (len) B(4); I32(v is ulong u ? checked((int)u) : Convert.ToInt32(v)); break;
                    case INT8: if (len) B(8); I64(Convert.ToInt64(v)); break;
                    case REAL: if (len) B(4); Bytes(BitConverter.GetBytes(Convert.ToSingle(v))); break;
                    case FLOAT: if (len) B(8); Bytes(BitConverter.GetBytes(Convert.ToDouble(v))); break;
                    case DEC:
                        var d = SqlDecimal.ConvertToPrecScale(new SqlDecimal(Convert.ToDecimal(v)), c.Prec, c.Scale);
                        B(17); B(d.IsPositive ? 1 : 0); foreach (var x in d.Data) I32(x); break;
                    case DATETIME:
                        var t = (DateTime)v; if (t.Year < 1753) t = new DateTime(1753, 1, 1);
                        long ticks = (long)Math.Round(t.TimeOfDay.Ticks / 10000m * 0.3m);
                        int days = (t.Date - new DateTime(1900, 1, 1)).Days;
                        if (ticks >= 25920000) { ticks = 0; days++; }
                        if (len) B(8); I32(days); I32((int)ticks); break;
                    case DATE: int dd = ((DateTime)v - DateTime.MinValue).Days; B(3); B(dd); B(dd >> 8); B(dd >> 16); break;
                    case TIME: long tt = ((TimeSpan)v).Ticks; B(5); I32((int)tt); B((int)(tt >> 32)); break;
                    case NVARCHAR:
                        var s = Encoding.Unicode.GetBytes(v is byte[] bb ? Encoding.UTF8.GetString(bb) : Convert.ToString(v, CultureInfo.InvariantCulture));
                        if (!c.Max && s.Length > 0xFFFE) throw new OverflowException("Value too long for column " + c.Name);
                        Var(s, c.Max); break;
                    case VARBINARY:
                        var b = v as byte[] ?? Encoding.UTF8.GetBytes(Convert.ToString(v, CultureInfo.InvariantCulture));
                        Var(b, c.Max); break;
                }
            }
        }

        void Var(byte[] b, bool plp)
        {
            if (!plp) { U16(b.Length); Bytes(b); return; }
            I64(b.Length); if (b.Length > 0) { I32(b.Length); Bytes(b); } I32(0);
        }
    }

    // One client connection.
    sealed class Tds
    {
        readonly TcpClient client; readonly NetworkStream net; Session session; int packetSize = 4096;

        public Tds(TcpClient c) { client = c; net = c.GetStream(); client.NoDelay = true; }

        public void Run()
        {
            try
            {
                while (true)
                {
                    var (type, status, data) = Read();
                    if (data == null) break;
                    var w = new W();
                    if ((status & 0x18) != 0 && session != null) { session.Reset(); w.Env(18, "", ""); }
                    switch (type)
                    {
                        case 0x12: PreLogin(w); break;
                        case 0x10: if (!Login(w, data)) { Send(w); return; } break;
                        case 0x01:
                            if (Program.Verbose) Console.WriteLine("batch: " + Encoding.Unicode.GetString(data, Headers(data), data.Length - Headers(data)));
                            session.Run(w, Encoding.Unicode.GetString(data, Headers(data), data.Length - Headers(data)), null, false);
                            w.Done(0xFD, 0, 0, 0); break;
                        case 0x03: Rpc(w, data); break;
                        case 0x06: w.Done(0xFD, 0x20, 0, 0); break;
                        default: w.Error(50000, "The SQL Server stand-in does not take TDS messages of type " + type + "."); w.Done(0xFD, 0x02, 0, 0); break;
                    }
                    Send(w);
                }
            }
            catch (IOException) { }
            catch (Exception e) { Console.Error.WriteLine("connection closed: " + e); }
            finally { session?.Dispose(); client.Close(); }
        }

        (byte, byte, byte[]) Read()
        {
            var ms = new MemoryStream(); byte type = 0, status = 0, first = 0xFF; var h = new byte[8];
            do
            {
                if (!Fill(h, 8)) return (0, 0, null);
                type = h[0]; status = h[1]; if (first == 0xFF) first = status;
                var body = new byte[(h[2] << 8 | h[3]) - 8];
                if (!Fill(body, body.Length)) return (0, 0, null);
                ms.Write(body, 0, body.Length);
            } while ((status & 1) == 0);
            return (type, first, ms.ToArray());
        }

        bool Fill(byte[] b, int n)
        {
            for (int o = 0; o < n;) { int k = net.Read(b, o, n - o); if (k <= 0) return false; o += k; }
            return true;
        }

        void Send(W w)
        {
            var data = w.M.ToArray(); int max = packetSize - 8, o = 0; byte id = 1;
            do
            {
                int n = Math.Min(max, data.Length - o); bool last = o + n >= data.Length;
                var p = new byte[n + 8];
                p[0] = 4; p[1] = (byte)(last ? 1 : 0); p[2] = (byte)((n + 8) >> 8); p[3] = (byte)(n + 8); p[4] = 0; p[5] = 0x34; p[6] = id++;
                Buffer.BlockCopy(data, o, p, 8, n); net.Write(p, 0, p.Length); o += n;
            } while (o < data.Length);
        }

        static int Headers(byte[] d) { int n = d.Length >= 4 ? BitConverter.ToInt32(d, 0) : 0; return n >= 4 && n <= d.Length ? n : 0; }

        static void PreLogin(W w)
        {
            // VERSION 11.0, ENCRYPTION = not supported (no TLS), INSTOPT ok, THREADID, MARS off
            byte[][] opts = { new byte[] { 11, 0, 0x0B, 0xB8, 0, 0 }, new byte[] { 2 }, new byte[] { 0 }, new byte[0], new byte[] { 0 } };
            int off = opts.Length * 5 + 1;
            for (int i = 0; i < opts.Length; i++) { w.B(i); w.B(off >> 8); w.B(off); w.B(0); w.B(opts[i].Length); off += opts[i].Length; }
            w.B(0xFF);
            foreach (var o in opts) w.Bytes(o);
        }

        bool Login(W w, byte[] d)
        {
            string Str(int at) => Encoding.Unicode.GetString(d, BitConverter.ToUInt16(d, at), BitConverter.ToUInt16(d, at + 2) * 2);
            int size = BitConverter.ToInt32(d, 8);
            string db = Str(68);
            try { session = new Session { Database = db }; }
            catch (Exception e)
            {
                w.Error(18456, "Login failed: the stand-in cannot reach MariaDB (" + e.Message + ")", 14); w.Done(0xFD, 0x02, 0, 0);
                return false;
            }
            if (size >= 512 && size <= 32767) packetSize = size;
            w.Env(1, db == "" ? "master" : db, "master");
            w.EnvCollation();
            w.Env(2, "us_english", "");
            w.LoginAck();
            w.Env(4, packetSize.ToString(), "4096");
            if ((d[27] & 0x10) != 0) { w.B(0xAE); w.B(0xFF); }
            w.Done(0xFD, 0, 0, 0);
            if (Program.Verbose) Console.WriteLine("login " + Str(40) + " database " + db);
            return true;
        }

        void Rpc(W w, byte[] d)
        {
            var r = new R(d, Headers(d));
            int nl = r.U16(); string proc = nl == 0xFFFF ? (r.U16() == 10 ? "sp_executesql" : "?") : r.Ucs(nl);
            r.U16();
            string stmt = null; var pars = new Dictionary<string, Tok>(); int n = 0;
            try
            {
                while (r.Pos < d.Length && d[r.Pos] != 0x80 && d[r.Pos] != 0xFF)
                {
                    string name = r.Ucs(r.B()); r.B();
                    var v = r.Value();
                    if (n++ == 0) stmt = v.K == T.Str ? v.Value : null;
                    else if (name != "") pars[name.ToLowerInvariant()] = v;
                }
            }
            catch (NotSupportedException e) { proc = e.Message; }
            if (proc != "sp_executesql" || stmt == null)
            {
                w.Error(2812, "The SQL Server stand-in runs only sp_executesql (" + proc + ").");
                w.Done(0xFE, 0x02, 0, 0); return;
            }
            if (Program.Verbose) Console.WriteLine("rpc: " + stmt + " " + string.Join(", ", pars.Keys));
            bool ok = session.Run(w, stmt, pars, true);
            w.B(0x79); w.I32(ok ? 0 : 1);
            w.Done(0xFE, ok ? 0 : 0x02, 0, 0);
        }
    }

    // Reads RPC parameters into SQL literals.
    sealed class R
    {
        readonly byte[] d; public int Pos;
        public R(byte[] data, int pos) { d = data; Pos = pos; }
        public int B() => d[Pos++];
        public int U16() { int v = BitConverter.ToUInt16(d, Pos); Pos += 2; return v; }
        public byte[] Take(int n) { var b = new byte[n]; Buffer.BlockCopy(d, Pos, b, 0, n); Pos += n; return b; }
        public string Ucs(int chars) => Encoding.Unicode.GetString(Take(chars * 2));

        static readonly CultureInfo Inv = CultureInfo.InvariantCulture;
        static Tok Num(string s) => new Tok(T.Num, s);
        static readonly Tok Null = new Tok(T.Word, "NULL");

        public Tok Value()
        {
            int ty = B();
            switch (ty)
            {
                case 0x26: case 0x68: case 0x6D: case 0x6E: case 0x6F: case 0x24: { B(); int n = B(); return n == 0 ? Null : Fixed(ty, Take(n)); }
                case 0x30: return Fixed(0x26, Take(1));
                case 0x34: return Fixed(0x26, Take(2));
                case 0x38: return Fixed(0x26, Take(4));
                case 0x7F: return Fixed(0x26, Take(8));
                case 0x32: return Fixed(0x68, Take(1));
                case 0x3B: return Fixed(0x6D, Take(4));
                case 0x3E: return Fixed(0x6D, Take(8));
                case 0x3D: return Fixed(0x6F, Take(8));
                case 0x6A: case 0x6C:
                    {
                        B(); B(); int scale = B(); int n = B(); if (n == 0) return Null;
                        bool pos = B() == 1; var ints = new int[4];
                        for (int i = 0; i < (n - 1) / 4; i++) { ints[i] = BitConverter.ToInt32(d, Pos); Pos += 4; }
                        return Num(new SqlDecimal(38, (byte)scale, pos, ints).ToString());
                    }
                case 0x28: { int n = B(); return n == 0 ? Null : Typed("DATE", Date(Take(3), 0).ToString("yyyy-MM-dd", Inv)); }
                case 0x29: case 0x2A: case 0x2B:
                    {
                        int scale = B(), n = B(); if (n == 0) return Null;
                        var b = Take(n); int tl = n - (ty == 0x29 ? 0 : 3) - (ty == 0x2B ? 2 : 0);
                        long units = 0; for (int i = tl - 1; i >= 0; i--) units = units << 8 | b[i];
                        var time = TimeSpan.FromTicks(units * (long)Math.Pow(10, 7 - scale));
                        if (ty == 0x29) return Typed("TIME", time.ToString(@"hh\:mm\:ss\.ffffff", Inv));
                        var dt = Date(b, tl) + time;
                        return Typed("TIMESTAMP", dt.ToString("yyyy-MM-dd HH:mm:ss.ffffff", Inv));
                    }
                case 0xE7: case 0xEF: case 0xA7: case 0xAF: case 0xA5: case 0xAD:
                    {
                        int max = U16(); bool text = ty != 0xA5 && ty != 0xAD; if (text) Take(5);
                        byte[] b;
                        if (max == 0xFFFF) b = Plp(); else { int n = U16(); b = n == 0xFFFF ? null : Take(n); }
                        return Bin(ty, b);
                    }
                case 0x63: case 0x23: case 0x22:
                    {
                        Pos += 4; if (ty != 0x22) Take(5);
                        int n = BitConverter.ToInt32(d, Pos); Pos += 4;
                        return Bin(ty == 0x63 ? 0xE7 : ty == 0x23 ? 0xA7 : 0xA5, n < 0 ? null : Take(n));
                    }
                case 0xF1: B(); return Bin(0xE7, Plp());
                default: throw new NotSupportedException("parameter type 0x" + ty.ToString("X2"));
            }
        }

        byte[] Plp()
        {
            ulong total = BitConverter.ToUInt64(d, Pos); Pos += 8;
            if (total == ulong.MaxValue) return null;
            var ms = new MemoryStream();
            while (true) { int n = BitConverter.ToInt32(d, Pos); Pos += 4; if (n == 0) break; ms.Write(d, Pos, n); Pos += n; }
            return ms.ToArray();
        }

        static DateTime Date(byte[] b, int at) => DateTime.MinValue.AddDays(b[at] | b[at + 1] << 8 | b[at + 2] << 16);

        static Tok Typed(string type, string v) => new Tok(T.Num, type + "'" + v + "'");

        static Tok Bin(int ty, byte[] b)
        {
            if (b == null) return Null;
            if (ty is 0xE7 or 0xEF) return Tok.Lit(Encoding.Unicode.GetString(b));
            if (ty is 0xA7 or 0xAF) return Tok.Lit(Encoding.Latin1.GetString(b));
            return Num(b.Length == 0 ? "X''" : "0x" + Convert.ToHexString(b));
        }

        static Tok Fixed(int ty, byte[] b)
        {
            switch (ty)
            {
                case 0x26: return Num(b.Length == 1 ? b[0].ToString() : b.Length == 2 ? BitConverter.ToInt16(b).ToString() : b.Length == 4 ? BitConverter.ToInt32(b).ToString() : BitConverter.ToInt64(b).ToString());
                case 0x68: return Num(b[0] != 0 ? "1" : "0");
                case 0x6D: return Num(b.Length == 4 ? BitConverter.ToSingle(b).ToString("R", Inv) : BitConverter.ToDouble(b).ToString("R", Inv));
                case 0x6E: return Num(((b.Length == 4 ? BitConverter.ToInt32(b) : (long)BitConverter.ToInt32(b) << 32 | BitConverter.ToUInt32(b, 4)) / 10000m).ToString(Inv));
                case 0x24: return Tok.Lit(new Guid(b).ToString());
                default:
                    var t = b.Length == 4 ? new DateTime(1900, 1, 1).AddDays(BitConverter.ToUInt16(b)).AddMinutes(BitConverter.ToUInt16(b, 2))
                        : new DateTime(1900, 1, 1).AddDays(BitConverter.ToInt32(b)).AddTicks((long)Math.Round(BitConverter.ToUInt32(b, 4) * 100000m / 3m));
                    return Typed("TIMESTAMP", t.ToString("yyyy-MM-dd HH:mm:ss.fff", Inv));
            }
        }
    }
}
