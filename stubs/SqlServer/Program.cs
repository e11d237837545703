// Stand-in for Microsoft SQL Server: listens on 127.0.0.1 (port from --port, default 1433) and speaks SQL Server's
// TDS 7.4 protocol to System.Data.SqlClient (no TLS, any SQL login). Each client connection gets its own MariaDB
// connection (--mariadb "<MySqlConnector connection string>" or $SQLSERVER_MARIADB) in sql_mode MSSQL; every statement
// is rewritten by TSql.cs and run there. "--apply file.sql ..." runs T-SQL script files (batches split at GO lines)
// through the same rewriting and exits.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Text.RegularExpressions;
using System.Threading;
using MySqlConnector;

namespace SqlServerStandIn
{
    static class Program
    {
        public static string MariaDb = "Server=127.0.0.1;Port=3306;User ID=root";
        public static bool Verbose = Environment.GetEnvironmentVariable("SQLSERVER_STANDIN_LOG") == "1";

        static int Main(string[] args)
        {
            int port = 1433; var files = new List<string>(); bool apply = false;
            MariaDb = Environment.GetEnvironmentVariable("SQLSERVER_MARIADB") ?? MariaDb;
            for (int i = 0; i < args.Length; i++)
            {
                if (args[i] == "--port") port = int.Parse(args[++i]);
                else if (args[i] == "--mariadb") MariaDb = args[++i];
                else if (args[i] == "--apply") apply = true;
                else if (args[i] == "--verbose") Verbose = true;
                else files.Add(args[i]);
            }
            var csb = new MySqlConnectionStringBuilder(MariaDb)
            {
                AllowUserVariables = true, UseAffectedRows = false, TreatTinyAsBoolean = false, GuidFormat = MySqlGuidFormat.None,
                ConvertZeroDateTime = true, CharacterSet = "utf8mb4", Pooling = false, DefaultCommandTimeout = 600, Database = ""
            };
            MariaDb = csb.ConnectionString;
            using (var s = new Session()) s.Bootstrap();
            if (apply) return Apply(files);

            var listener = new TcpListener(IPAddress.Loopback, port);
            listener.Start();
            Console.WriteLine("SQL Server stand-in listening on 127.0.0.1:" + port);
            while (true)
            {
                var client = listener.AcceptTcpClient();
                new Thread(() => new Tds(client).Run()) { IsBackground = true }.Start();
            }
        }

        static int Apply(List<string> files)
        {
            using var s = new Session();
            foreach (var f in files)
            {
                foreach (var batch in Regex.Split(File.ReadAllText(f), @"^\s*GO\s*$", RegexOptions.Multiline | RegexOptions.IgnoreCase))
                {
                    if (batch.Trim().Length == 0) continue;
                    if (!s.Run(new W(), batch, null, false))
                    {
                        Console.Error.WriteLine(Path.GetFileName(f) + ": " + s.LastError + Environment.NewLine + batch.Trim());
                        return 1;
                    }
                }
                s.Exec("INSERT INTO mssql_sys.applied (file, applied) VALUES ('" + Path.GetFileName(f).Replace("'", "''") + "', NOW()) ON DUPLICATE KEY UPDATE applied = NOW()");
                Console.WriteLine("applied " + f);
            }
            return 0;
        }
    }

    sealed class Col
    {
        public string Name, Schema, Table, BaseName; public byte Ty, Prec, Scale; public int Size; public bool Null, Ident, Key, Expr, Max;
    }

    // One client's MariaDB session and SET options.
    sealed class Session : IDisposable
    {
        public readonly MySqlConnection Db;
        public bool FmtOnly, Browse, NoCount; public string Database = "", LastError;

        public Session()
        {
            Db = new MySqlConnection(Program.MariaDb); Db.Open();
            Exec("SET SESSION sql_mode = 'MSSQL,NO_BACKSLASH_ESCAPES,STRICT_ALL_TABLES'");
        }

        public void Dispose() => Db.Dispose();

        public void Exec(string sql) { using var c = new MySqlCommand(sql, Db); c.ExecuteNonQuery(); }

        public void Reset() { FmtOnly = Browse = NoCount = false; }

        // What SQL Server has built in: sys.* catalog views (for ctlGridAttributes) and a bit helper for CAST(x AS bit).
        public void Bootstrap()
        {
            const string len = "CASE WHEN c.DATA_TYPE IN ('varchar','char') THEN c.CHARACTER_MAXIMUM_LENGTH * 2 WHEN c.DATA_TYPE LIKE '%text' OR c.DATA_TYPE LIKE '%blob' THEN -1 "
                + "WHEN c.DATA_TYPE IN ('bigint','datetime','double') THEN 8 WHEN c.DATA_TYPE = 'smallint' THEN 2 WHEN c.DATA_TYPE IN ('bit','tinyint') THEN 1 "
                + "WHEN c.DATA_TYPE = 'date' THEN 3 WHEN c.DATA_TYPE IN ('decimal','varbinary','binary') THEN IFNULL(c.CHARACTER_OCTET_LENGTH, 17) ELSE 4 END";
            const string name = "CASE DATA_TYPE WHEN 'varchar' THEN 'nvarchar' WHEN 'char' THEN 'nchar' WHEN 'text' THEN 'nvarchar' WHEN 'tinytext' THEN 'nvarchar' "
                + "WHEN 'mediumtext' THEN 'nvarchar' WHEN 'longtext' THEN 'nvarchar' WHEN 'double' THEN 'float' WHEN 'float' THEN 'real' WHEN 'blob' THEN 'varbinary' "
                + "WHEN 'longblob' THEN 'varbinary' WHEN 'mediumblob' THEN 'varbinary' ELSE DATA_TYPE END";
            foreach (var sql in new[] {
                "SET SESSION sql_mode = DEFAULT",
                "CREATE DATABASE IF NOT EXISTS mssql_sys",
                "CREATE TABLE IF NOT EXISTS mssql_sys.bits (v INT PRIMARY KEY, b BIT(1) NOT NULL)",
                "INSERT IGNORE INTO mssql_sys.bits VALUES (0, 0), (1, 1)",
                "CREATE TABLE IF NOT EXISTS mssql_sys.applied (file VARCHAR(255) PRIMARY KEY, applied DATETIME NOT NULL)",
                "CREATE OR REPLACE VIEW mssql_sys.schemas AS SELECT CAST(CRC32(SCHEMA_NAME) AS SIGNED) AS schema_id, SCHEMA_NAME AS name FROM information_schema.SCHEMATA",
                "CREATE OR REPLACE VIEW mssql_sys.tables AS SELECT CAST(CRC32(CONCAT(TABLE_SCHEMA, '.', TABLE_NAME)) AS SIGNED) AS object_id, "
                    + "CAST(CRC32(TABLE_SCHEMA) AS SIGNED) AS schema_id, TABLE_NAME AS name FROM information_schema.TABLES WHERE TABLE_TYPE = 'BASE TABLE'",
                "CREATE OR REPLACE VIEW mssql_sys.types AS SELECT DISTINCT CAST(CRC32(DATA_TYPE) AS SIGNED) AS system_type_id, CAST(CRC32(DATA_TYPE) AS SIGNED) AS user_type_id, "
                    + name + " AS name FROM information_schema.COLUMNS",
                "CREATE OR REPLACE VIEW mssql_sys.columns AS SELECT CAST(CRC32(CONCAT(c.TABLE_SCHEMA, '.', c.TABLE_NAME)) AS SIGNED) AS object_id, "
                    + "CAST(c.ORDINAL_POSITION AS SIGNED) AS column_id, c.COLUMN_NAME AS name, CAST(CRC32(c.DATA_TYPE) AS SIGNED) AS system_type_id, "
                    + "CAST(CRC32(c.DATA_TYPE) AS SIGNED) AS user_type_id, CAST(" + len + " AS SIGNED) AS max_length, "
                    + "CAST(IFNULL(c.NUMERIC_PRECISION, 0) AS SIGNED) AS `precision`, CAST(IFNULL(c.NUMERIC_SCALE, 0) AS SIGNED) AS scale, nb.b AS is_nullable, ib.b AS is_identity "
                    + "FROM information_schema.COLUMNS c JOIN mssql_sys.bits nb ON nb.v = (c.IS_NULLABLE = 'YES') JOIN mssql_sys.bits ib ON ib.v = (c.EXTRA LIKE '%auto_increment%')" })
                Exec(sql);
        }

        static readonly Dictionary<int, int> Numbers = new Dictionary<int, int> {
            [1062] = 2627, [1146] = 208, [1054] = 207, [1064] = 102, [1048] = 515, [1451] = 547, [1452] = 547, [1406] = 8152, [1366] = 245, [1292] = 241, [1050] = 2714 };

        // Runs one T-SQL batch (or the statement of an sp_executesql call) and writes its tokens; false after an error.
        public bool Run(W w, string text, Dictionary<string, Tok> pars, bool rpc)
        {
            byte done = rpc ? (byte)0xFF : (byte)0xFD;
            long mark = w.M.Length; Stmt at = null;
            try
            {
                foreach (var s in TSql.Translate(text, pars)) { mark = w.M.Length; at = s; One(w, s, done); }
                return true;
            }
            catch (Exception e) when (!(e is System.IO.IOException))
            {
                // the failed statement's partial output is dropped; the batch stops there
                int n = e is MySqlException m ? (Numbers.TryGetValue(m.Number, out var k) ? k : 50000) : e is SqlError q ? q.Number : 50000;
                LastError = e.Message;
                Console.Error.WriteLine("error " + n + ": " + e.Message + " | " + (at != null && at.Act == Act.Exec ? at.Sql : text));
                w.M.SetLength(mark);
                w.Error(n, e.Message);
                w.Done(done, 0x03, 0, 0);
                return false;
            }
        }

        void One(W w, Stmt s, byte done)
        {
            switch (s.Act)
            {
                case Act.NoOp: w.Done(done, 0x01, 0, 0); return;
                case Act.Option:
                    if (s.Option == "FMTONLY") FmtOnly = s.On; else if (s.Option == "NO_BROWSETABLE") Browse = s.On; else NoCount = s.On;
                    w.Done(done, 0x01, 0, 0); return;
                case Act.Use:
                    w.Env(1, s.Db, Database); Database = s.Db; w.Done(done, 0x01, 0, 0); return;
            }
            if (FmtOnly && s.Kind != "SELECT") { w.Done(done, 0x01, 0, 0); return; }
            int cmd = s.Kind switch { "SELECT" => 0xC1, "INSERT" => 0xC3, "DELETE" => 0xC4, "UPDATE" => 0xC5, _ => 0 };
            long mark = w.M.Length;
            for (int attempt = 0; ; attempt++)
            {
                try
                {
                    if (Program.Verbose) Console.WriteLine("  -> " + s.Sql);
                    using var c = new MySqlCommand(s.Sql, Db);
                    using var r = c.ExecuteReader();
                    bool sets = false;
                    do
                    {
                        if (r.FieldCount == 0) continue;
                        sets = true;
                        var cols = Columns(r);
                        w.ColMetadata(cols);
                        if (Browse) w.BrowseInfo(cols, Database);
                        long n = 0;
                        if (!FmtOnly) while (r.Read()) { w.Row(cols, r); n++; }
                        w.Done(done, NoCount ? 0x01 : 0x11, 0xC1, n);
                    } while (r.NextResult());
                    if (!sets) w.Done(done, NoCount || cmd == 0 ? 0x01 : 0x11, cmd, Math.Max(r.RecordsAffected, 0));
                    return;
                }
                catch (MySqlException e) when (attempt < 8 && Fix(s, e))
                {
                    w.M.SetLength(mark);
                }
            }
        }

        // SQL Server converts 'True'/'False' for bit and int columns and dates in the session's formats; strict MariaDB
        // refuses them. Such a literal is rewritten where MariaDB names it, and the statement runs again.
        static bool Fix(Stmt s, MySqlException e)
        {
            var m = Regex.Match(e.Message, @"^Incorrect (\w+) value: '(.*)' for column", RegexOptions.Singleline);
            if (!m.Success && e.Number != 1406) return false;
            bool date = m.Success && m.Groups[1].Value is "datetime" or "date", any = false;
            string value = m.Success ? m.Groups[2].Value : null;
            for (int i = 0; i < s.Toks.Count; i++)
            {
                var t = s.Toks[i]; string v = t.K == T.Str ? t.Value : null;
                if (v == null || value != null && v != value) continue;
                Tok rep = null;
                if (date) { var d = ParseDate(v); if (d != null) rep = Tok.Lit(d.Value.ToString("yyyy-MM-dd HH:mm:ss.fff", System.Globalization.CultureInfo.InvariantCulture)); }
                else if (v.Equals("True", StringComparison.OrdinalIgnoreCase) || v == "1") rep = new Tok(T.Num, "1");
                else if (v.Equals("False", StringComparison.OrdinalIgnoreCase) || v == "0") rep = new Tok(T.Num, "0");
                if (rep == null) continue;
                rep.Sp = t.Sp; s.Toks[i] = rep; any = true;
            }
            return any;
        }

        static DateTime? ParseDate(string v)
        {
            var inv = System.Globalization.CultureInfo.InvariantCulture; var st = System.Globalization.DateTimeStyles.AllowWhiteSpaces;
            string[] formats = { "yyyyMMdd HH:mm:ss", "yyyyMMdd HH:mm:ss.fff", "yyyyMMdd", "yyyyMMdd H:mm:ss" };
            if (DateTime.TryParseExact(v, formats, inv, st, out var d)) return d;
            var culture = v.Contains('.') && !v.Contains('-') ? new System.Globalization.CultureInfo("de-DE") : v.Contains('/') ? new System.Globalization.CultureInfo("en-US") : inv;
            return DateTime.TryParse(v, culture, st, out d) ? d : null;
        }

        static List<Col> Columns(MySqlDataReader r)
        {
            var list = new List<Col>();
            foreach (MySqlDbColumn c in r.GetColumnSchema())
            {
                var col = new Col { Name = c.ColumnName, Schema = c.BaseSchemaName, Table = c.BaseTableName, BaseName = c.BaseColumnName ?? c.ColumnName,
                    Null = c.AllowDBNull != false, Ident = c.IsAutoIncrement == true, Key = c.IsKey == true, Size = c.ColumnSize ?? 0 };
                col.Expr = string.IsNullOrEmpty(col.Table);
                switch (c.ProviderType)
                {
                    case MySqlDbType.Bit: col.Ty = col.Size == 1 ? W.BIT : W.INT8; break;
                    case MySqlDbType.Bool: col.Ty = W.BIT; break;
                    case MySqlDbType.UByte: col.Ty = W.INT1; break;
                    case MySqlDbType.Byte: case MySqlDbType.Int16: case MySqlDbType.Year: col.Ty = W.INT2; break;
                    case MySqlDbType.UInt16: case MySqlDbType.Int24: case MySqlDbType.UInt24: case MySqlDbType.Int32: case MySqlDbType.Null: col.Ty = W.INT4; break;
                    case MySqlDbType.UInt32: col.Ty = W.INT8; break;
                    case MySqlDbType.Int64: col.Ty = col.Expr ? W.INT4 : W.INT8; break;    // COUNT(*), literals: int as on SQL Server
                    case MySqlDbType.UInt64: col.Ty = W.DEC; col.Prec = 38; break;          // @@IDENTITY is numeric(38,0)
                    case MySqlDbType.Decimal: case MySqlDbType.NewDecimal:
                        col.Ty = W.DEC; col.Prec = (byte)Math.Clamp(c.NumericPrecision ?? 38, 1, 38); col.Scale = (byte)Math.Min(c.NumericScale ?? 0, col.Prec); break;
                    case MySqlDbType.Float: col.Ty = W.REAL; break;
                    case MySqlDbType.Double: col.Ty = W.FLOAT; break;
                    case MySqlDbType.DateTime: case MySqlDbType.Timestamp: case MySqlDbType.Newdate: col.Ty = W.DATETIME; break;
                    case MySqlDbType.Date: col.Ty = W.DATE; break;
                    case MySqlDbType.Time: col.Ty = W.TIME; break;
                    case MySqlDbType.TinyBlob: case MySqlDbType.Blob: case MySqlDbType.MediumBlob: case MySqlDbType.LongBlob: case MySqlDbType.Geometry:
                        col.Ty = W.VARBINARY; col.Max = true; break;
                    case MySqlDbType.Binary: case MySqlDbType.VarBinary: col.Ty = W.VARBINARY; col.Max = col.Size > 8000; break;
                    case MySqlDbType.Text: case MySqlDbType.MediumText: case MySqlDbType.LongText: case MySqlDbType.JSON: col.Ty = W.NVARCHAR; col.Max = true; break;
                    default: col.Ty = W.NVARCHAR; col.Max = col.Size > 4000; break;
                }
                if (col.Ty == W.NVARCHAR) col.Size = Math.Max(col.Size, 1);
                list.Add(col);
            }
            return list;
        }
    }
}
