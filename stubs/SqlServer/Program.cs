// Stands in for Microsoft SQL Server, which cannot run on this machine: a small TDS 7.4 server on
// 127.0.0.1 that the unmodified System.Data.SqlClient (under Mono) talks to. Statements run on
// SQLite (Microsoft.Data.Sqlite), one file <data>/<DATABASE>.db per database. The T-SQL that the
// project's files and schema scripts send gets only the rewrites SQLite needs: three-part names
// X.DBO.Y reach database X through ATTACH, dbo. is dropped, SELECT TOP n becomes LIMIT n, N'..'
// loses its N, @@IDENTITY becomes SCOPE_IDENTITY(); in CREATE TABLE, INT IDENTITY becomes an
// AUTOINCREMENT key, text columns compare without regard to case (COLLATE NOCASE) and BIT columns
// take 'True'/'False'. GETDATE(), SCOPE_IDENTITY() and SUSER_SNAME() are SQLite functions here.
//
//   SqlServer [--port 1433] [--data <dir>] [--init <DB>=<script.sql>]...
//
// --init drops the database's file and runs the T-SQL script (or the scripts of a comma-separated list) (batches split at GO) into a new one
// before the server listens.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Text.RegularExpressions;
using System.Threading;
using Microsoft.Data.Sqlite;

namespace SqlServerStandIn
{
    static class Program
    {
        public static string DataDir = "data";

        static int Main(string[] args)
        {
            Encoding.RegisterProvider(CodePagesEncodingProvider.Instance);
            int port = 1433;
            var inits = new List<string>();
            for (int i = 0; i < args.Length; i++)
            {
                if (args[i] == "--port" && i + 1 < args.Length) port = int.Parse(args[++i]);
                else if (args[i] == "--data" && i + 1 < args.Length) DataDir = args[++i];
                else if (args[i] == "--init" && i + 1 < args.Length) inits.Add(args[++i]);
                else { Console.Error.WriteLine("usage: SqlServer [--port N] [--data DIR] [--init DB=script.sql]..."); return 2; }
            }
            Directory.CreateDirectory(DataDir);
            foreach (var init in inits)
            {
                int eq = init.IndexOf('=');
                if (eq <= 0) { Console.Error.WriteLine("--init needs DB=script.sql"); return 2; }
                string db = init.Substring(0, eq), script = init.Substring(eq + 1);
                try { InitDatabase(db, script); Console.WriteLine($"database {db} created from {script}"); }
                catch (Exception ex) { Console.Error.WriteLine($"--init {db}: {ex.Message}"); return 1; }
            }
            var listener = new TcpListener(IPAddress.Loopback, port);
            listener.Start();
            Console.WriteLine($"listening on 127.0.0.1:{port}, data in {Path.GetFullPath(DataDir)}");
            while (true)
            {
                var client = listener.AcceptTcpClient();
                new Thread(() => new Session(client).Run()) { IsBackground = true }.Start();
            }
        }

        static void InitDatabase(string db, string scriptPath)
        {
            string file = Engine.DbFile(db);
            foreach (var f in new[] { file, file + "-wal", file + "-shm", file + "-journal" })
                if (File.Exists(f)) File.Delete(f);
            string script = string.Join("\nGO\n", scriptPath.Split(',').Select(File.ReadAllText));
            using var engine = new Engine(db, "sa", create: true);
            engine.ExecuteSimple("PRAGMA journal_mode=WAL");
            foreach (var batch in Regex.Split(script, @"^\s*GO\s*$", RegexOptions.Multiline | RegexOptions.IgnoreCase))
                foreach (var stmt in Engine.Split(batch))
                    engine.Execute(stmt, null);
        }
    }

    // An error that goes back to the client as an ERROR token.
    class SqlError : Exception
    {
        public int Number; public byte Class;
        public SqlError(int number, string message, byte cls = 16) : base(message) { Number = number; Class = cls; }
    }

    enum Kind { Int, BigInt, Bit, DateTime, Float, NVarChar, VarBinary }

    class Column { public string Name; public Kind Kind; public int Length; public bool Nullable; }

    class Result
    {
        public List<Column> Columns;        // null for a statement without a result set
        public List<object[]> Rows = new List<object[]>();
        public long Count; public ushort CurCmd; public bool HasCount;
    }

    // Runs translated T-SQL on the SQLite file of one database.
    class Engine : IDisposable
    {
        public string Database;
        public SqliteConnection Conn;
        readonly string user;
        readonly HashSet<string> attached = new HashSet<string>(StringComparer.OrdinalIgnoreCase);

        public Engine(string db, string user, bool create = false)
        {
            this.user = user;
            Open(db, create);
        }

        // The file of a database; an existing file is found whatever the case of its name.
        public static string DbFile(string db)
        {
            foreach (var f in Directory.GetFiles(Program.DataDir, "*.db"))
                if (string.Equals(Path.GetFileNameWithoutExtension(f), db, StringComparison.OrdinalIgnoreCase)) return f;
            return Path.Combine(Program.DataDir, db + ".db");
        }

        public static bool Exists(string db) =>
            db.Equals("master", StringComparison.OrdinalIgnoreCase) || File.Exists(DbFile(db));

        public void Open(string db, bool create = false)
        {
            Conn?.Dispose();
            attached.Clear();
            bool master = db.Equals("master", StringComparison.OrdinalIgnoreCase);
            if (!create && !Exists(db))
                throw new SqlError(4060, $"Cannot open database \"{db}\" requested by the login. The login failed.", 11);
            var csb = new SqliteConnectionStringBuilder
            {
                DataSource = master ? ":memory:" : DbFile(db),
                Mode = master ? SqliteOpenMode.Memory : SqliteOpenMode.ReadWriteCreate,
                Pooling = false,
                DefaultTimeout = 30
            };
            Conn = new SqliteConnection(csb.ToString());
            Conn.Open();
            var c = Conn;
            Conn.CreateFunction("GETDATE", () => Tds.Canonical(DateTime.Now));
            Conn.CreateFunction("SCOPE_IDENTITY", () => SQLitePCL.raw.sqlite3_last_insert_rowid(c.Handle));
            Conn.CreateFunction("SUSER_SNAME", () => user);
            ExecuteSimple("PRAGMA foreign_keys=ON");
            Database = master ? "master" : Path.GetFileNameWithoutExtension(DbFile(db));
        }

        public bool InTransaction => SQLitePCL.raw.sqlite3_get_autocommit(Conn.Handle) == 0;

        public void ExecuteSimple(string sql)
        {
            using var cmd = Conn.CreateCommand();
            cmd.CommandText = sql;
            cmd.ExecuteNonQuery();
        }

        // Splits a batch into statements at semicolons outside strings, names and comments;
        // comments are dropped.
        public static List<string> Split(string sql)
        {
            var list = new List<string>();
            var sb = new StringBuilder();
            for (int i = 0; i < sql.Length; i++)
            {
                char c = sql[i];
                if (c == '\'' || c == '"' || c == '[')
                {
                    char end = c == '[' ? ']' : c;
                    int j = i + 1;
                    while (j < sql.Length)
                    {
                        if (sql[j] == end && j + 1 < sql.Length && sql[j + 1] == end) j += 2;   // doubled: escaped
                        else if (sql[j] == end) break;
                        else j++;
                    }
                    j = Math.Min(j, sql.Length - 1);
                    sb.Append(sql, i, j - i + 1);
                    i = j;
                }
                else if (c == '-' && i + 1 < sql.Length && sql[i + 1] == '-')
                {
                    int j = sql.IndexOf('\n', i);
                    i = (j < 0 ? sql.Length : j) - 1;
                    sb.Append(' ');
                }
                else if (c == '/' && i + 1 < sql.Length && sql[i + 1] == '*')
                {
                    int j = sql.IndexOf("*/", i + 2, StringComparison.Ordinal);
                    i = (j < 0 ? sql.Length : j + 2) - 1;
                    sb.Append(' ');
                }
                else if (c == ';')
                {
                    if (sb.ToString().Trim().Length > 0) list.Add(sb.ToString().Trim());
                    sb.Clear();
                }
                else sb.Append(c);
            }
            if (sb.ToString().Trim().Length > 0) list.Add(sb.ToString().Trim());
            return list;
        }

        const RegexOptions IC = RegexOptions.IgnoreCase;

        // The fewest rewrites SQLite needs; string literals are left alone.
        string Translate(string stmt)
        {
            bool create = Regex.IsMatch(stmt, @"^CREATE\s+TABLE\b", IC);
            int top = -1;
            var m = Regex.Match(stmt, @"^SELECT\s+(DISTINCT\s+)?TOP\s*\(?\s*(\d+)\s*\)?", IC);
            if (m.Success)
            {
                top = int.Parse(m.Groups[2].Value);
                stmt = "SELECT " + m.Groups[1].Value + stmt.Substring(m.Length);
            }
            var parts = Regex.Split(stmt, @"('(?:[^']|'')*')");
            for (int i = 0; i < parts.Length; i += 2)
            {
                string s = parts[i];
                if (i + 1 < parts.Length) s = Regex.Replace(s, @"(?<![\w@$#\]])N$", "", IC);
                s = Regex.Replace(s, @"@@IDENTITY\b", "SCOPE_IDENTITY()", IC);
                s = Regex.Replace(s, @"(?<![.\w\]])(?:\[(\w+)\]|(\w+))\s*\.\s*(?:\[dbo\]|dbo)?\s*\.(?=\s*[\[\w])", x =>
                {
                    string db = x.Groups[1].Success ? x.Groups[1].Value : x.Groups[2].Value;
                    if (db.Equals(Database, StringComparison.OrdinalIgnoreCase)) return "";
                    Attach(db);
                    return "[" + db + "].";
                }, IC);
                s = Regex.Replace(s, @"(?<![.\w\]])(?:\[dbo\]|dbo)\s*\.(?=\s*[\[\w])", "", IC);
                if (create)
                {
                    s = Regex.Replace(s, @"\b(?:BIG)?INT\s+IDENTITY\s*\(\s*\d+\s*,\s*\d+\s*\)(\s+NOT\s+NULL)?(\s+PRIMARY\s+KEY)?",
                        "INTEGER NOT NULL PRIMARY KEY AUTOINCREMENT", IC);
                    s = Regex.Replace(s, @"\bN?(?:VAR)?CHAR\s*\(\s*MAX\s*\)", "TEXT", IC);
                    s = Regex.Replace(s, @"\bVARBINARY\s*\(\s*MAX\s*\)", "BLOB", IC);
                    s = Regex.Replace(s, @"\bN?(?:VAR)?CHAR\s*\(\s*\d+\s*\)|\bN?TEXT\b", "$0 COLLATE NOCASE", IC);
                }
                parts[i] = s;
            }
            stmt = string.Concat(parts);
            if (top >= 0) stmt += " LIMIT " + top;
            return stmt;
        }

        void Attach(string db)
        {
            if (attached.Contains(db)) return;
            if (!File.Exists(DbFile(db))) throw new SqlError(208, $"Invalid object name: database '{db}' does not exist.");
            using var cmd = Conn.CreateCommand();
            cmd.CommandText = "ATTACH DATABASE $f AS [" + db + "]";
            cmd.Parameters.AddWithValue("$f", DbFile(db));
            try { cmd.ExecuteNonQuery(); }
            catch (SqliteException ex) { throw new SqlError(50000, ex.Message); }
            attached.Add(db);
        }

        // SQL Server turns 'True'/'False' into a bit; these triggers do so for SQLite's BIT columns.
        void BitTriggers(string stmt)
        {
            var t = Regex.Match(stmt, @"^CREATE\s+TABLE\s+\[?(\w+)\]?", IC);
            foreach (Match c in Regex.Matches(stmt, @"[(,]\s*\[?(\w+)\]?\s+BIT\b", IC))
            {
                string tb = t.Groups[1].Value, col = c.Groups[1].Value;
                string fix = $"BEGIN UPDATE [{tb}] SET [{col}] = CASE WHEN lower(NEW.[{col}]) IN ('true','1') THEN 1 " +
                             $"WHEN lower(NEW.[{col}]) IN ('false','0') THEN 0 ELSE NEW.[{col}] END WHERE rowid = NEW.rowid; END";
                ExecuteSimple($"CREATE TRIGGER [{tb}_{col}_bit_ins] AFTER INSERT ON [{tb}] WHEN typeof(NEW.[{col}]) = 'text' {fix}");
                ExecuteSimple($"CREATE TRIGGER [{tb}_{col}_bit_upd] AFTER UPDATE OF [{col}] ON [{tb}] WHEN typeof(NEW.[{col}]) = 'text' {fix}");
            }
        }

        public Result Execute(string stmt, List<KeyValuePair<string, object>> ps)
        {
            var res = new Result();
            string first = Regex.Match(stmt, @"^\w+").Value.ToUpperInvariant();
            if (first == "SET") return res;   // session options (NOCOUNT, ...) have no meaning here
            string sql = Translate(stmt);
            try
            {
                using var cmd = Conn.CreateCommand();
                cmd.CommandText = sql;
                if (ps != null)
                    foreach (var p in ps)
                        if (Regex.IsMatch(sql, Regex.Escape(p.Key) + @"\b", IC)) cmd.Parameters.AddWithValue(p.Key, p.Value ?? DBNull.Value);
                using var r = cmd.ExecuteReader();
                if (r.FieldCount > 0)
                {
                    var schema = r.GetSchemaTable();
                    var raw = new List<object[]>();
                    while (r.Read())
                    {
                        var row = new object[r.FieldCount];
                        for (int i = 0; i < row.Length; i++) row[i] = r.IsDBNull(i) ? null : r.GetValue(i);
                        raw.Add(row);
                    }
                    res.Columns = new List<Column>();
                    for (int i = 0; i < r.FieldCount; i++)
                    {
                        var sr = schema.Rows[i];
                        bool isBase = sr["BaseColumnName"] is string bc && bc.Length > 0;
                        string decl = isBase ? sr["DataTypeName"] as string : null;
                        var col = ColumnFor(r.GetName(i), decl, raw.Select(x => x[i]).ToList());
                        col.Nullable = !isBase || !(sr["AllowDBNull"] is bool b) || b || raw.Any(x => x[i] == null);
                        res.Columns.Add(col);
                    }
                    foreach (var row in raw)
                    {
                        for (int i = 0; i < row.Length; i++) row[i] = Convert(row[i], res.Columns[i].Kind);
                        res.Rows.Add(row);
                    }
                    res.Count = raw.Count; res.HasCount = true; res.CurCmd = 0xC1;
                }
                else if (first == "INSERT" || first == "UPDATE" || first == "DELETE")
                {
                    res.Count = r.RecordsAffected; res.HasCount = true;
                    res.CurCmd = (ushort)(first == "INSERT" ? 0xC3 : first == "DELETE" ? 0xC4 : 0xC5);
                }
            }
            catch (SqliteException ex) { throw MapError(ex); }
            if (Regex.IsMatch(sql, @"^CREATE\s+TABLE\b", IC)) BitTriggers(sql);
            return res;
        }

        static SqlError MapError(SqliteException ex)
        {
            var inner = Regex.Match(ex.Message, @"SQLite Error \d+: '(.*?)'\.");
            string m = inner.Success ? inner.Groups[1].Value : ex.Message;
            int n = m.Contains("no such table") ? 208 : m.Contains("no such column") ? 207 : m.Contains("syntax error") ? 102
                  : m.Contains("UNIQUE constraint") ? 2627 : m.Contains("FOREIGN KEY constraint") ? 547
                  : m.Contains("NOT NULL constraint") ? 515 : 50000;
            return new SqlError(n, m);
        }

        // The column's TDS type: from its declared type, or from its values for an expression.
        static Column ColumnFor(string name, string decl, List<object> values)
        {
            var col = new Column { Name = name, Length = 4000 };
            string d = (decl ?? "").ToUpperInvariant();
            var len = Regex.Match(d, @"\(\s*(\d+)");
            if (d.Contains("BIGINT")) col.Kind = Kind.BigInt;
            else if (d.Contains("INT")) col.Kind = Kind.Int;
            else if (d == "BIT") col.Kind = Kind.Bit;
            else if (d.Contains("DATE") || d.Contains("TIME")) col.Kind = Kind.DateTime;
            else if (Regex.IsMatch(d, "FLOAT|REAL|DOUB|DEC|NUMERIC|MONEY")) col.Kind = Kind.Float;
            else if (Regex.IsMatch(d, "CHAR|TEXT|CLOB"))
            {
                col.Kind = Kind.NVarChar;
                col.Length = len.Success ? int.Parse(len.Groups[1].Value) : -1;
            }
            else if (Regex.IsMatch(d, "BLOB|BINARY")) { col.Kind = Kind.VarBinary; col.Length = -1; }
            else
            {
                var vs = values.Where(v => v != null).ToList();
                if (vs.Count > 0 && vs.All(v => v is long)) col.Kind = vs.All(v => (long)v >= int.MinValue && (long)v <= int.MaxValue) ? Kind.Int : Kind.BigInt;
                else if (vs.Count > 0 && vs.All(v => v is long || v is double)) col.Kind = Kind.Float;
                else if (vs.Count > 0 && vs.All(v => v is byte[])) { col.Kind = Kind.VarBinary; col.Length = -1; }
                else col.Kind = Kind.NVarChar;
            }
            if (col.Kind == Kind.NVarChar && (col.Length > 4000 || values.Any(v => v != null && System.Convert.ToString(v, CultureInfo.InvariantCulture).Length > col.Length)))
                col.Length = -1;   // sent as NVARCHAR(MAX)
            return col;
        }

        static object Convert(object v, Kind k)
        {
            if (v == null) return null;
            var inv = CultureInfo.InvariantCulture;
            try
            {
                switch (k)
                {
                    case Kind.Int: return System.Convert.ToInt32(v, inv);
                    case Kind.BigInt: return System.Convert.ToInt64(v, inv);
                    case Kind.Float: return System.Convert.ToDouble(v, inv);
                    case Kind.Bit:
                        if (v is string s) return s.Equals("true", StringComparison.OrdinalIgnoreCase) || (s != "0" && !s.Equals("false", StringComparison.OrdinalIgnoreCase) && double.Parse(s, inv) != 0);
                        return System.Convert.ToDouble(v, inv) != 0;
                    case Kind.DateTime: return DateTime.Parse((string)v, inv);
                    case Kind.VarBinary: return v as byte[] ?? Encoding.UTF8.GetBytes(System.Convert.ToString(v, inv));
                    default: return v is double dd ? dd.ToString("R", inv) : v is byte[] bb ? System.Convert.ToHexString(bb) : System.Convert.ToString(v, inv);
                }
            }
            catch (Exception ex) when (ex is FormatException || ex is InvalidCastException || ex is OverflowException)
            {
                throw new SqlError(245, $"Conversion failed when converting the value '{v}' to {k}.");
            }
        }

        public void Dispose() => Conn?.Dispose();
    }

    // Writes one TDS message (tokens) and sends it in packets.
    class Tds
    {
        public static readonly byte[] Collation = { 0x09, 0x04, 0xD0, 0x00, 0x34 };   // SQL_Latin1_General_CP1_CI_AS
        public readonly MemoryStream Buf = new MemoryStream();
        public readonly BinaryWriter W;
        public Tds() { W = new BinaryWriter(Buf, Encoding.Unicode); }

        // DATETIME keeps 1/300 s: a stored value is rounded so that it comes back unchanged.
        public static string Canonical(DateTime d) => FromTds(ToTds(d)).ToString("yyyy-MM-dd HH:mm:ss.fff", CultureInfo.InvariantCulture);
        public static (int, uint) ToTds(DateTime d)
        {
            int days = (d.Date - new DateTime(1900, 1, 1)).Days;
            uint t = (uint)Math.Round(d.TimeOfDay.TotalMilliseconds * 0.3);
            if (t >= 25920000) { days++; t = 0; }
            return (days, t);
        }
        public static DateTime FromTds((int days, uint t) v) =>
            new DateTime(1900, 1, 1).AddDays(v.days).AddMilliseconds(Math.Round(v.t * 10 / 3.0));

        public void BVarChar(string s) { W.Write((byte)s.Length); W.Write(Encoding.Unicode.GetBytes(s)); }
        public void USVarChar(string s) { W.Write((ushort)s.Length); W.Write(Encoding.Unicode.GetBytes(s)); }

        public void EnvChange(byte type, string newValue, string oldValue)
        {
            var b = new Tds(); b.W.Write(type); b.BVarChar(newValue); b.BVarChar(oldValue);
            Token(0xE3, b);
        }
        public void EnvChangeBytes(byte type, byte[] newValue, byte[] oldValue)
        {
            var b = new Tds(); b.W.Write(type);
            b.W.Write((byte)newValue.Length); b.W.Write(newValue);
            b.W.Write((byte)oldValue.Length); b.W.Write(oldValue);
            Token(0xE3, b);
        }
        void Token(byte token, Tds body)
        {
            W.Write(token); W.Write((ushort)body.Buf.Length); W.Write(body.Buf.ToArray());
        }

        public void LoginAck()
        {
            var b = new Tds();
            b.W.Write((byte)1);
            b.W.Write(new byte[] { 0x74, 0x00, 0x00, 0x04 });
            b.BVarChar("Microsoft SQL Server");
            b.W.Write(new byte[] { 11, 0, 0, 0 });
            Token(0xAD, b);
        }

        public void Error(SqlError e)
        {
            var b = new Tds();
            b.W.Write(e.Number); b.W.Write((byte)1); b.W.Write(e.Class);
            b.USVarChar(e.Message.Length > 4000 ? e.Message.Substring(0, 4000) : e.Message);
            b.BVarChar("SqlServerStandIn"); b.BVarChar(""); b.W.Write(1);
            Token(0xAA, b);
        }

        public void Done(byte token, ushort status, ushort curCmd, long count)
        {
            W.Write(token); W.Write(status); W.Write(curCmd); W.Write(count);
        }

        public void ReturnStatus(int value) { W.Write((byte)0x79); W.Write(value); }

        public void ResultSet(Result r)
        {
            W.Write((byte)0x81); W.Write((ushort)r.Columns.Count);
            foreach (var c in r.Columns)
            {
                W.Write(0u);                                             // user type
                W.Write((ushort)((c.Nullable ? 1 : 0) | 0x08));          // nullable, updateable unknown
                switch (c.Kind)
                {
                    case Kind.Int: if (c.Nullable) { W.Write((byte)0x26); W.Write((byte)4); } else W.Write((byte)0x38); break;
                    case Kind.BigInt: if (c.Nullable) { W.Write((byte)0x26); W.Write((byte)8); } else W.Write((byte)0x7F); break;
                    case Kind.Bit: if (c.Nullable) { W.Write((byte)0x68); W.Write((byte)1); } else W.Write((byte)0x32); break;
                    case Kind.DateTime: if (c.Nullable) { W.Write((byte)0x6F); W.Write((byte)8); } else W.Write((byte)0x3D); break;
                    case Kind.Float: if (c.Nullable) { W.Write((byte)0x6D); W.Write((byte)8); } else W.Write((byte)0x3E); break;
                    case Kind.NVarChar: W.Write((byte)0xE7); W.Write((ushort)(c.Length < 0 ? 0xFFFF : c.Length * 2)); W.Write(Collation); break;
                    case Kind.VarBinary: W.Write((byte)0xA5); W.Write((ushort)0xFFFF); break;
                }
                BVarChar(c.Name);
            }
            foreach (var row in r.Rows)
            {
                W.Write((byte)0xD1);
                for (int i = 0; i < row.Length; i++) Value(r.Columns[i], row[i]);
            }
        }

        void Value(Column c, object v)
        {
            bool n = c.Nullable;
            switch (c.Kind)
            {
                case Kind.Int: if (v == null) { W.Write((byte)0); break; } if (n) W.Write((byte)4); W.Write((int)v); break;
                case Kind.BigInt: if (v == null) { W.Write((byte)0); break; } if (n) W.Write((byte)8); W.Write((long)v); break;
                case Kind.Bit: if (v == null) { W.Write((byte)0); break; } if (n) W.Write((byte)1); W.Write((byte)((bool)v ? 1 : 0)); break;
                case Kind.Float: if (v == null) { W.Write((byte)0); break; } if (n) W.Write((byte)8); W.Write((double)v); break;
                case Kind.DateTime:
                    if (v == null) { W.Write((byte)0); break; }
                    if (n) W.Write((byte)8);
                    var (days, t) = ToTds((DateTime)v); W.Write(days); W.Write(t); break;
                case Kind.NVarChar:
                case Kind.VarBinary:
                    byte[] data = v == null ? null : v as byte[] ?? Encoding.Unicode.GetBytes((string)v);
                    if (c.Length >= 0 && c.Kind == Kind.NVarChar) { if (data == null) W.Write((ushort)0xFFFF); else { W.Write((ushort)data.Length); W.Write(data); } break; }
                    if (data == null) { W.Write(ulong.MaxValue); break; }
                    W.Write((ulong)data.Length);
                    if (data.Length > 0) { W.Write((uint)data.Length); W.Write(data); }
                    W.Write(0u); break;
            }
        }

        public void Send(Stream s, int packetSize)
        {
            var data = Buf.ToArray();
            int max = packetSize - 8, pos = 0;
            byte id = 1;
            do
            {
                int n = Math.Min(max, data.Length - pos);
                bool last = pos + n >= data.Length;
                var h = new byte[] { 0x04, (byte)(last ? 1 : 0), (byte)((n + 8) >> 8), (byte)(n + 8), 0, 51, id++, 0 };
                s.Write(h, 0, 8); s.Write(data, pos, n);
                pos += n;
            } while (pos < data.Length);
            s.Flush();
        }
    }

    // One client connection.
    class Session
    {
        readonly TcpClient client;
        Stream s;
        Engine engine;
        string loginDb = "master", user = "";
        int packetSize = 4096;
        long tranId;
        byte[] tranDescriptor = new byte[8];

        public Session(TcpClient c) { client = c; }

        public void Run()
        {
            try
            {
                s = client.GetStream();
                while (true)
                {
                    var (type, reset, msg) = Read();
                    if (msg == null) break;
                    if (reset && type != 0x06) Reset();
                    switch (type)
                    {
                        case 0x12: PreLogin(); break;
                        case 0x10: if (!Login(msg)) return; break;
                        case 0x01: Batch(msg); break;
                        case 0x03: Rpc(msg); break;
                        case 0x0E: Transaction(msg); break;
                        case 0x06: { var t = new Tds(); t.Done(0xFD, 0x20, 0, 0); t.Send(s, packetSize); break; }
                        default: Console.Error.WriteLine($"packet type {type} not handled"); return;
                    }
                }
            }
            catch (IOException) { }
            catch (Exception ex) { Console.Error.WriteLine("session: " + ex); }
            finally { engine?.Dispose(); client.Close(); }
        }

        // A message: the packets up to the one with the end-of-message bit.
        (byte, bool, byte[]) Read()
        {
            var ms = new MemoryStream();
            byte type = 0; bool reset = false, firstPacket = true;
            while (true)
            {
                var h = ReadExact(8);
                if (h == null) return (0, false, null);
                if (firstPacket) { type = h[0]; reset = (h[1] & 0x08) != 0; firstPacket = false; }
                int len = (h[2] << 8) | h[3];
                var body = ReadExact(len - 8);
                if (body == null) return (0, false, null);
                ms.Write(body);
                if ((h[1] & 0x01) != 0) return (type, reset, ms.ToArray());
            }
        }

        byte[] ReadExact(int n)
        {
            var b = new byte[n];
            int got = 0;
            while (got < n)
            {
                int r = s.Read(b, got, n - got);
                if (r == 0) return null;
                got += r;
            }
            return b;
        }

        void PreLogin()
        {
            // VERSION, ENCRYPTION (NOT_SUP: no TLS), INSTOPT, THREADID, MARS (off)
            var opts = new (byte, byte[])[] { (0, new byte[] { 11, 0, 0, 0, 0, 0 }), (1, new byte[] { 2 }), (2, new byte[] { 0 }), (3, new byte[0]), (4, new byte[] { 0 }) };
            var t = new Tds();
            int offset = opts.Length * 5 + 1;
            foreach (var (tok, data) in opts)
            {
                t.W.Write(tok); t.W.Write((byte)(offset >> 8)); t.W.Write((byte)offset);
                t.W.Write((byte)(data.Length >> 8)); t.W.Write((byte)data.Length);
                offset += data.Length;
            }
            t.W.Write((byte)0xFF);
            foreach (var (_, data) in opts) t.W.Write(data);
            t.Send(s, packetSize);
        }

        string LoginString(byte[] m, int at) =>
            Encoding.Unicode.GetString(m, BitConverter.ToUInt16(m, at), BitConverter.ToUInt16(m, at + 2) * 2);

        // SQL logins are taken as they come; an integrated login (SSPI) gets the same answer.
        bool Login(byte[] m)
        {
            packetSize = Math.Clamp(BitConverter.ToInt32(m, 8), 512, 32767);
            user = LoginString(m, 40);
            string db = LoginString(m, 68);
            if (db.Length > 0) loginDb = db;
            var t = new Tds();
            try { engine = new Engine(loginDb, user.Length > 0 ? user : Environment.UserName); }
            catch (SqlError e)
            {
                t.Error(e); t.Error(new SqlError(18456, $"Login failed for user '{user}'.", 14)); t.Done(0xFD, 0x02, 0, 0);
                t.Send(s, packetSize);
                return false;
            }
            loginDb = engine.Database;
            t.EnvChange(1, engine.Database, "master");
            t.EnvChangeBytes(7, Tds.Collation, new byte[0]);
            t.EnvChange(2, "us_english", "");
            t.LoginAck();
            t.EnvChange(4, packetSize.ToString(), "4096");
            t.Done(0xFD, 0, 0, 0);
            t.Send(s, packetSize);
            return true;
        }

        // A pooled connection taken again: its transaction ends and its database is the login's.
        void Reset()
        {
            if (engine.InTransaction) engine.ExecuteSimple("ROLLBACK");
            if (!engine.Database.Equals(loginDb, StringComparison.OrdinalIgnoreCase)) engine.Open(loginDb);
        }

        static int SkipHeaders(byte[] m) => BitConverter.ToInt32(m, 0);

        void Batch(byte[] m)
        {
            int p = SkipHeaders(m);
            string sql = Encoding.Unicode.GetString(m, p, m.Length - p);
            var t = new Tds();
            Run(t, sql, null, false);
            t.Send(s, packetSize);
        }

        // Runs the statements; each ends with DONE (batch) or DONEINPROC (RPC).
        void Run(Tds t, string sql, List<KeyValuePair<string, object>> ps, bool rpc)
        {
            byte done = (byte)(rpc ? 0xFF : 0xFD);
            try
            {
                var stmts = Engine.Split(sql);
                if (stmts.Count == 0 && !rpc) t.Done(0xFD, 0, 0, 0);
                for (int i = 0; i < stmts.Count; i++)
                {
                    var r = engine.Execute(stmts[i], ps);
                    if (r.Columns != null) t.ResultSet(r);
                    ushort status = (ushort)((rpc || i < stmts.Count - 1 ? 0x01 : 0) | (r.HasCount ? 0x10 : 0) | (engine.InTransaction ? 0x04 : 0));
                    t.Done(done, status, r.CurCmd, r.Count);
                }
            }
            catch (SqlError e)
            {
                t.Error(e);
                t.Done(done, (ushort)(0x02 | (rpc ? 0x01 : 0)), 0, 0);
            }
            if (rpc) { t.ReturnStatus(0); t.Done(0xFE, 0, 0, 0); }
        }

        void Rpc(byte[] m)
        {
            int p = SkipHeaders(m);
            ushort nameLen = BitConverter.ToUInt16(m, p); p += 2;
            string proc;
            if (nameLen == 0xFFFF) { proc = BitConverter.ToUInt16(m, p) == 10 ? "sp_executesql" : "#" + BitConverter.ToUInt16(m, p); p += 2; }
            else { proc = Encoding.Unicode.GetString(m, p, nameLen * 2); p += nameLen * 2; }
            p += 2;   // option flags
            var t = new Tds();
            var ps = new List<KeyValuePair<string, object>>();
            try
            {
                while (p < m.Length)
                {
                    int nl = m[p++];
                    string name = Encoding.Unicode.GetString(m, p, nl * 2); p += nl * 2;
                    p++;   // status flags
                    ps.Add(new KeyValuePair<string, object>(name, ReadParam(m, ref p)));
                }
            }
            catch (SqlError e) { t.Error(e); t.Done(0xFE, 0x02, 0, 0); t.Send(s, packetSize); return; }

            string bare = proc.Split('.').Last().Trim('[', ']');
            if (bare.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase) && ps.Count > 0)
                Run(t, (string)ps[0].Value, ps.Skip(2).ToList(), true);
            else if (bare.Equals("sp_databases", StringComparison.OrdinalIgnoreCase))
            {
                var r = new Result
                {
                    Columns = new List<Column> {
                        new Column { Name = "DATABASE_NAME", Kind = Kind.NVarChar, Length = 128 },
                        new Column { Name = "DATABASE_SIZE", Kind = Kind.Int, Nullable = true },
                        new Column { Name = "REMARKS", Kind = Kind.NVarChar, Length = 254, Nullable = true } }
                };
                foreach (var f in Directory.GetFiles(Program.DataDir, "*.db").OrderBy(x => x, StringComparer.OrdinalIgnoreCase))
                    r.Rows.Add(new object[] { Path.GetFileNameWithoutExtension(f), (int)(new FileInfo(f).Length / 1024), null });
                t.ResultSet(r);
                t.Done(0xFF, 0x11, 0xC1, r.Rows.Count);
                t.ReturnStatus(0); t.Done(0xFE, 0, 0, 0);
            }
            else { t.Error(new SqlError(2812, $"Could not find stored procedure '{proc}'.")); t.Done(0xFE, 0x02, 0, 0); }
            t.Send(s, packetSize);
        }

        // A typed parameter value, turned into what SQLite stores.
        static object ReadParam(byte[] m, ref int p)
        {
            byte type = m[p++];
            switch (type)
            {
                case 0x26: case 0x68: case 0x6D: case 0x6F:   // INTN, BITN, FLTN, DATETIMEN
                    {
                        p++;
                        int len = m[p++];
                        int at = p; p += len;
                        if (len == 0) return null;
                        if (type == 0x26) return len == 1 ? m[at] : len == 2 ? BitConverter.ToInt16(m, at) : len == 4 ? BitConverter.ToInt32(m, at) : BitConverter.ToInt64(m, at);
                        if (type == 0x68) return m[at] != 0 ? 1L : 0L;
                        if (type == 0x6D) return len == 4 ? BitConverter.ToSingle(m, at) : BitConverter.ToDouble(m, at);
                        if (len == 4) return Tds.Canonical(new DateTime(1900, 1, 1).AddDays(BitConverter.ToUInt16(m, at)).AddMinutes(BitConverter.ToUInt16(m, at + 2)));
                        return Tds.Canonical(Tds.FromTds((BitConverter.ToInt32(m, at), BitConverter.ToUInt32(m, at + 4))));
                    }
                case 0x6C: case 0x6A:   // NUMERICN, DECIMALN
                    {
                        p++;
                        p++; int scale = m[p++];
                        int len = m[p++];
                        int at = p; p += len;
                        if (len == 0) return null;
                        var mag = new byte[len - 1];
                        Array.Copy(m, at + 1, mag, 0, len - 1);
                        var v = new System.Numerics.BigInteger(mag, isUnsigned: true);
                        if (m[at] == 0) v = -v;
                        if (scale == 0) return (long)v;
                        return (double)v / Math.Pow(10, scale);
                    }
                case 0xE7: case 0xA7: case 0xEF: case 0xAF: case 0xA5: case 0xAD:   // (N)VARCHAR, (N)CHAR, VARBINARY, BINARY
                    {
                        ushort max = BitConverter.ToUInt16(m, p); p += 2;
                        bool text = type != 0xA5 && type != 0xAD;
                        if (text) p += 5;
                        byte[] data;
                        if (max == 0xFFFF)
                        {
                            ulong total = BitConverter.ToUInt64(m, p); p += 8;
                            if (total == ulong.MaxValue) return null;
                            var ms = new MemoryStream();
                            while (true)
                            {
                                int chunk = BitConverter.ToInt32(m, p); p += 4;
                                if (chunk == 0) break;
                                ms.Write(m, p, chunk); p += chunk;
                            }
                            data = ms.ToArray();
                        }
                        else
                        {
                            ushort len = BitConverter.ToUInt16(m, p); p += 2;
                            if (len == 0xFFFF) return null;
                            data = new byte[len]; Array.Copy(m, p, data, 0, len); p += len;
                        }
                        if (!text) return data;
                        return type == 0xE7 || type == 0xEF ? Encoding.Unicode.GetString(data) : Encoding.GetEncoding(1252).GetString(data);
                    }
                default:
                    throw new SqlError(8016, $"The parameter type 0x{type:X2} is not supported by this stand-in.");
            }
        }

        void Transaction(byte[] m)
        {
            int p = SkipHeaders(m);
            ushort req = BitConverter.ToUInt16(m, p);
            var t = new Tds();
            try
            {
                if (req == 5)   // begin
                {
                    engine.ExecuteSimple("BEGIN IMMEDIATE");
                    tranDescriptor = BitConverter.GetBytes(Interlocked.Increment(ref tranId));
                    t.EnvChangeBytes(8, tranDescriptor, new byte[0]);
                }
                else if (req == 7 || req == 8)   // commit, rollback
                {
                    if (engine.InTransaction) engine.ExecuteSimple(req == 7 ? "COMMIT" : "ROLLBACK");
                    t.EnvChangeBytes((byte)(req == 7 ? 9 : 10), new byte[0], tranDescriptor);
                }
                else throw new SqlError(50000, $"Transaction request {req} is not supported by this stand-in.");
                t.Done(0xFD, 0, 0, 0);
            }
            catch (SqliteException ex) { t.Error(new SqlError(50000, ex.Message)); t.Done(0xFD, 0x02, 0, 0); }
            catch (SqlError e) { t.Error(e); t.Done(0xFD, 0x02, 0, 0); }
            t.Send(s, packetSize);
        }
    }
}
