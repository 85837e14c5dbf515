// Part of the stand-in for Microsoft SQL Server: one client's database session, run by SQLite (Debian's libsqlite3), with the light T-SQL translation the project's SQL needs.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Runtime.InteropServices;
using System.Text;
using System.Text.RegularExpressions;

namespace SqlServerStandIn
{
    /// <summary>An error to hand back to the client as an ERROR token.</summary>
    internal sealed class SqlError : Exception
    {
        public readonly int Number;
        public readonly byte Class;
        public SqlError(string message, int number = 50000, byte cls = 16) : base(message) { Number = number; Class = cls; }
    }

    /// <summary>One result set as SQLite computed it.</summary>
    internal sealed class ResultSet
    {
        public string[] Names;
        public string[] DeclTypes;
        public List<object[]> Rows = new List<object[]>();
    }

    internal static class Native
    {
        private const string Lib = "libsqlite3.so.0";
        public const int OK = 0, ROW = 100, DONE = 101;
        public static readonly IntPtr Transient = new IntPtr(-1);
        [DllImport(Lib)] public static extern int sqlite3_open_v2(byte[] file, out IntPtr db, int flags, IntPtr vfs);
        [DllImport(Lib)] public static extern int sqlite3_close_v2(IntPtr db);
        [DllImport(Lib)] public static extern int sqlite3_busy_timeout(IntPtr db, int ms);
        [DllImport(Lib)] public static extern int sqlite3_prepare_v2(IntPtr db, IntPtr sql, int n, out IntPtr stmt, out IntPtr tail);
        [DllImport(Lib)] public static extern int sqlite3_step(IntPtr stmt);
        [DllImport(Lib)] public static extern int sqlite3_finalize(IntPtr stmt);
        [DllImport(Lib)] public static extern IntPtr sqlite3_sql(IntPtr stmt);
        [DllImport(Lib)] public static extern int sqlite3_column_count(IntPtr stmt);
        [DllImport(Lib)] public static extern IntPtr sqlite3_column_name(IntPtr stmt, int i);
        [DllImport(Lib)] public static extern IntPtr sqlite3_column_decltype(IntPtr stmt, int i);
        [DllImport(Lib)] public static extern IntPtr sqlite3_column_table_name(IntPtr stmt, int i);
        [DllImport(Lib)] public static extern int sqlite3_column_type(IntPtr stmt, int i);
        [DllImport(Lib)] public static extern long sqlite3_column_int64(IntPtr stmt, int i);
        [DllImport(Lib)] public static extern double sqlite3_column_double(IntPtr stmt, int i);
        [DllImport(Lib)] public static extern IntPtr sqlite3_column_text16(IntPtr stmt, int i);
        [DllImport(Lib)] public static extern int sqlite3_column_bytes16(IntPtr stmt, int i);
        [DllImport(Lib)] public static extern IntPtr sqlite3_column_blob(IntPtr stmt, int i);
        [DllImport(Lib)] public static extern int sqlite3_column_bytes(IntPtr stmt, int i);
        [DllImport(Lib)] public static extern int sqlite3_bind_parameter_count(IntPtr stmt);
        [DllImport(Lib)] public static extern IntPtr sqlite3_bind_parameter_name(IntPtr stmt, int i);
        [DllImport(Lib)] public static extern int sqlite3_bind_int64(IntPtr stmt, int i, long v);
        [DllImport(Lib)] public static extern int sqlite3_bind_double(IntPtr stmt, int i, double v);
        [DllImport(Lib, CharSet = CharSet.Unicode)] public static extern int sqlite3_bind_text16(IntPtr stmt, int i, string v, int n, IntPtr free);
        [DllImport(Lib)] public static extern int sqlite3_bind_blob(IntPtr stmt, int i, byte[] v, int n, IntPtr free);
        [DllImport(Lib)] public static extern int sqlite3_bind_null(IntPtr stmt, int i);
        [DllImport(Lib)] public static extern int sqlite3_changes(IntPtr db);
        [DllImport(Lib)] public static extern IntPtr sqlite3_errmsg(IntPtr db);
        [DllImport(Lib)] public static extern int sqlite3_error_offset(IntPtr db);
        [DllImport(Lib)] public static extern int sqlite3_get_autocommit(IntPtr db);

        public static string Utf8(IntPtr p)
        {
            if (p == IntPtr.Zero) return null;
            int n = 0;
            while (Marshal.ReadByte(p, n) != 0) n++;
            var b = new byte[n];
            Marshal.Copy(p, b, 0, n);
            return Encoding.UTF8.GetString(b);
        }
    }

    /// <summary>
    /// A client's session: the open database file, and the running of batches, parameters, USE, BACKUP DATABASE,
    /// CREATE DATABASE and the sys.databases / sysobjects catalog.
    /// </summary>
    internal sealed class Session : IDisposable
    {
        private const string Ext = ".db";
        /// <summary>SQLSTANDIN_TRACE=1 writes every batch to standard error.</summary>
        private static readonly bool Trace = Environment.GetEnvironmentVariable("SQLSTANDIN_TRACE") == "1";
        private readonly string dataDir;
        private IntPtr db;
        public string Database { get; private set; }

        public Session(string dataDir) { this.dataDir = dataDir; }

        public bool InTransaction => db != IntPtr.Zero && Native.sqlite3_get_autocommit(db) == 0;

        public void Dispose()
        {
            if (db != IntPtr.Zero) Native.sqlite3_close_v2(db);
            db = IntPtr.Zero;
        }

        #region Databases (one file each)
        /// <summary>The file of a database; a name is matched without regard to case, as SQL Server does.</summary>
        private string FileOf(string name, bool mustExist)
        {
            name = Unquote(name);
            if (name.Length == 0 || name.IndexOfAny(new[] { '/', '\\', ':', '\0' }) >= 0 || name.StartsWith("."))
                throw new SqlError($"Database '{name}' does not exist. Make sure that the name is entered correctly.", 911);
            string found = Directory.GetFiles(dataDir, "*" + Ext)
                .FirstOrDefault(f => string.Equals(Path.GetFileNameWithoutExtension(f), name, StringComparison.OrdinalIgnoreCase));
            if (found == null && mustExist)
                throw new SqlError($"Database '{name}' does not exist. Make sure that the name is entered correctly.", 911);
            return found ?? Path.Combine(dataDir, name + Ext);
        }

        private static string Unquote(string name)
        {
            name = name.Trim();
            if (name.StartsWith("[") && name.EndsWith("]")) return name.Substring(1, name.Length - 2).Replace("]]", "]");
            if (name.StartsWith("\"") && name.EndsWith("\"")) return name.Substring(1, name.Length - 2);
            return name;
        }

        private static IntPtr Open(string file)
        {
            if (Native.sqlite3_open_v2(Encoding.UTF8.GetBytes(file + "\0"), out IntPtr h, 0x02 | 0x04, IntPtr.Zero) != Native.OK)
            {
                string msg = Native.Utf8(Native.sqlite3_errmsg(h));
                Native.sqlite3_close_v2(h);
                throw new SqlError(msg);
            }
            // A locked database file is retried for up to 15 seconds before the statement fails
            // with SQLite's busy error. SQL Server by default waits for a lock without a time
            // limit.
            Native.sqlite3_busy_timeout(h, 15000);
            return h;
        }

        /// <summary>Switches to a database; create is used by the login, which opens (and makes) its database.</summary>
        public void Use(string name, bool create)
        {
            string file = FileOf(name, !create);
            IntPtr h = Open(file);
            if (db != IntPtr.Zero) Native.sqlite3_close_v2(db);
            db = h;
            Database = Path.GetFileNameWithoutExtension(file);
            // The catalog views live outside the user's file: sys is an in-memory schema, sysobjects a temp view.
            Run("ATTACH DATABASE ':memory:' AS sys;" +
                "CREATE TABLE sys.databases (name nvarchar(128) COLLATE NOCASE, database_id int, create_date datetime, state tinyint, state_desc nvarchar(60));" +
                "CREATE TEMP VIEW sysobjects AS SELECT name, rowid AS id, CASE type WHEN 'table' THEN 'U' WHEN 'view' THEN 'V' ELSE 'TR' END AS xtype," +
                " CASE type WHEN 'table' THEN 'U' WHEN 'view' THEN 'V' ELSE 'TR' END AS type, 0 AS category FROM main.sqlite_master" +
                " WHERE type IN ('table', 'view', 'trigger') AND name NOT LIKE 'sqlite%';" +
                "CREATE TEMP VIEW sysdatabases AS SELECT name, database_id AS dbid, create_date AS crdate FROM sys.databases", null, null);
        }

        private void RefreshDatabases()
        {
            // Ids are dealt out again on each refresh, while SQL Server keeps a database_id for
            // the life of the database. Master, tempdb, model and msdb take 1 to 4 in this order,
            // and other files take 5 upward in case-insensitive name order. With master, shop and
            // archive, archive is 5 and shop 6; adding bank shifts them to 6 and 7.
            var system = new[] { "master", "tempdb", "model", "msdb" };
            var names = Directory.GetFiles(dataDir, "*" + Ext).Select(Path.GetFileNameWithoutExtension)
                .OrderBy(n => Array.FindIndex(system, s => s.Equals(n, StringComparison.OrdinalIgnoreCase)) is int i && i >= 0 ? i : 99)
                .ThenBy(n => n, StringComparer.OrdinalIgnoreCase).ToList();
            Run("DELETE FROM sys.databases", null, null);
            int nextId = 5;
            foreach (string n in names)
            {
                int sys = Array.FindIndex(system, s => s.Equals(n, StringComparison.OrdinalIgnoreCase));
                var p = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase)
                {
                    ["@n"] = n, ["@i"] = (long)(sys >= 0 ? sys + 1 : nextId++),
                    ["@d"] = File.GetCreationTime(Path.Combine(dataDir, n + Ext))
                };
                // This sys.databases has only five columns, every row is ONLINE, and create_date
                // is the file's creation time. SQL Server's view has many more columns.
                Run("INSERT INTO sys.databases VALUES (@n, @i, @d, 0, 'ONLINE')", p, null);
            }
        }

        /// <summary>BACKUP DATABASE: a consistent copy of the database file (VACUUM INTO), GZip-compressed when asked.</summary>
        private void Backup(string name, List<string> targets, bool compress, int step, Tokens w)
        {
            string src = FileOf(name, true);
            string tmp = Path.Combine(Path.GetTempPath(), "sqlstandin-" + Guid.NewGuid().ToString("N") + Ext);
            var started = DateTime.Now;
            IntPtr keep = db;
            db = Open(src);
            try { Run("VACUUM INTO @tmp", new Dictionary<string, object> { ["@tmp"] = tmp }, null); }
            finally { Native.sqlite3_close_v2(db); db = keep; }
            try
            {
                byte[] data = File.ReadAllBytes(tmp);
                // Pages are counted as 4096-byte blocks of the copy, while SQL Server counts 8 KB
                // pages, so a 1,048,576-byte copy reports 256 pages. The device gets a SQLite
                // file, gzip-compressed under COMPRESSION, not a SQL Server backup.
                long pages = data.Length / 4096, done = 0, total = (long)data.Length * targets.Count;
                int reported = 0;
                foreach (string target in targets)
                {
                    try
                    {
                        using (var outFile = File.Create(target))
                        using (Stream dest = compress ? new GZipStream(outFile, CompressionLevel.Optimal) : (Stream)outFile)
                            for (int pos = 0; pos < data.Length; pos += 65536)
                            {
                                int n = Math.Min(65536, data.Length - pos);
                                dest.Write(data, pos, n);
                                done += n;
                                // Progress runs over all devices together. With STATS = 10 and two
                                // 100,000-byte copies, total is 200,000. After the first
                                // 65,536-byte chunk the figure is 32, so 10, 20 and 30 percent are
                                // sent at once, and 100 comes only at the end of the second
                                // device.
                                for (; step > 0 && reported + step <= done * 100 / total; reported += step)
                                    w?.Message(false, 3211, 0, $"{reported + step} percent processed.");
                            }
                    }
                    catch (Exception ex) when (ex is IOException || ex is UnauthorizedAccessException || ex is ArgumentException)
                    {
                        throw new SqlError($"Cannot open backup device '{target}'. {ex.Message}", 3201);
                    }
                }
                double secs = Math.Max((DateTime.Now - started).TotalSeconds, 0.001);
                w?.Message(false, 4035, 0, $"Processed {pages} pages for database '{Path.GetFileNameWithoutExtension(src)}', file '{Path.GetFileName(src)}'.");
                w?.Message(false, 3014, 0, $"BACKUP DATABASE successfully processed {pages} pages in {secs.ToString("0.000", CultureInfo.InvariantCulture)} seconds.");
            }
            finally { File.Delete(tmp); }
        }
        #endregion

        #region Batches
        private const string Name = @"(?:\[[^\]]+\]|""[^""]+""|[\w$#@]+)";
        /// <summary>
        /// These commands are recognized only at the start of a line or right after a semicolon,
        /// and they end at the line's end or a semicolon. IF takes a single statement, with no ELSE
        /// and no BEGIN ... END block, both of which SQL Server allows.
        /// </summary>
        private static readonly Regex Special = new Regex(
            @"(?:^|(?<=;))\s*(?:USE\s+(?<use>" + Name + @")" +
            @"|BACKUP\s+DATABASE\s+(?<bdb>" + Name + @")\s+TO\s+(?<to>DISK\s*=\s*(?:\x01\d+\x01|@\w+)(?:\s*,\s*DISK\s*=\s*(?:\x01\d+\x01|@\w+))*)(?<with>\s+WITH\s+[^;\r\n]*)?" +
            @"|CREATE\s+DATABASE\s+(?<cdb>" + Name + @")" +
            @"|DECLARE\s+(?<var>@\w+)\s+\w+(?:\s*\([^)]*\))?(?:\s*=\s*(?<expr>[^;\r\n]+))?|SET\s+(?<var>@\w+)\s*=\s*(?<expr>[^;\r\n]+)" +
            @"|PRINT\s+(?<print>[^;\r\n]+)|IF\s+(?<if>[^;\r\n]+?)\s+(?<then>(?:SET|INSERT|UPDATE|DELETE|DROP|PRINT)\b[^;\r\n]*))\s*;?",
            RegexOptions.IgnoreCase | RegexOptions.Multiline);

        /// <summary>T-SQL → SQLite, only where the project's SQL (and the usual script lines) need it.</summary>
        private static readonly (Regex, string)[] Rules = new (string, string)[]
        {
            (@"\bSET\s+(NOCOUNT|ANSI_[A-Z_]+|QUOTED_IDENTIFIER|ARITHABORT|XACT_ABORT|CONCAT_NULL_YIELDS_NULL|NUMERIC_ROUNDABORT|IMPLICIT_TRANSACTIONS|NO_BROWSETABLE|FMTONLY)\s+(ON|OFF)\b\s*;?", ""),
            (@"\bSET\s+TRANSACTION\s+ISOLATION\s+LEVEL\s+(READ\s+(UN)?COMMITTED|REPEATABLE\s+READ|SNAPSHOT|SERIALIZABLE)\s*;?", ""),
            (@"(\[master\]|\bmaster)\s*\.\s*(\[?dbo\]?\s*)?\.?\s*(?=\[?sys)", ""),
            (@"(\[dbo\]|\bdbo)\s*\.\s*(?=[\[\w""])", ""),
            (@"@@IDENTITY\b|\bSCOPE_IDENTITY\s*\(\s*\)", "last_insert_rowid()"),
            (@"@@ROWCOUNT\b", "changes()"),
            (@"@@VERSION\b", "('SQL Server stand-in on SQLite ' || sqlite_version())"),
            (@"\bGETDATE\s*\(\s*\)|\bSYSDATETIME\s*\(\s*\)|\bCURRENT_TIMESTAMP\b", "(strftime('%Y-%m-%d %H:%M:%f','now','localtime'))"),
            (@"\bGETUTCDATE\s*\(\s*\)|\bSYSUTCDATETIME\s*\(\s*\)", "(strftime('%Y-%m-%d %H:%M:%f','now'))"),
            (@"\bISNULL\s*\(", "IFNULL("),
            (@"\bLEN\s*\(", "LENGTH("),
            (@"\(\s*MAX\s*\)", "(-1)"),
            (@"\b(BEGIN|COMMIT|ROLLBACK)\s+TRAN\b", "$1 TRANSACTION"),
            (@"\b(TINYINT|SMALLINT|INT|BIGINT|INTEGER)\s+(NOT\s+NULL\s+)?IDENTITY\s*(\(\s*\d+\s*,\s*\d+\s*\))?((?:\s+NOT\s+NULL|\s+NULL)*)(\s+(CONSTRAINT\s+\S+\s+)?PRIMARY\s+KEY(\s+(NON)?CLUSTERED)?)?",
                "INTEGER PRIMARY KEY AUTOINCREMENT$4"),
            (@"\b(NON)?CLUSTERED\b", ""),
            (@"\)\s*ON\s+\[PRIMARY\](\s*TEXTIMAGE_ON\s+\[PRIMARY\])?", ")"),
            (@"\bIF\s+OBJECT_ID\s*\([^)]*\)\s+IS\s+NOT\s+NULL\s+DROP\s+(TABLE|VIEW)\b", "DROP $1 IF EXISTS"),
            (@"\bIF\s+OBJECT_ID\s*\([^)]*\)\s+IS\s+NULL\s+CREATE\s+(TABLE|VIEW)\b", "CREATE $1 IF NOT EXISTS"),
        }.Select(r => (new Regex(r.Item1, RegexOptions.IgnoreCase | RegexOptions.Multiline), r.Item2)).ToArray();

        private static readonly HashSet<string> StatementStarts = new HashSet<string>(StringComparer.OrdinalIgnoreCase)
        { "SELECT", "INSERT", "UPDATE", "DELETE", "CREATE", "DROP", "ALTER", "BEGIN", "COMMIT", "ROLLBACK", "REPLACE", "SAVEPOINT", "RELEASE", "PRAGMA", "VACUUM" };

        /// <summary>
        /// Runs a batch (a SQL batch, or sp_executesql's statement with its parameters). Results and counts go to w;
        /// the first error stops the batch and is thrown as a SqlError.
        /// </summary>
        public void RunBatch(string sql, Dictionary<string, object> prms, Tokens w)
        {
            if (Trace) Console.Error.WriteLine($"[{Database}] {sql}" + (prms == null ? "" : " -- " + string.Join(", ", prms.Select(p => p.Key + "=" + p.Value))));
            var lits = new List<string>();
            string text = Mask(sql, lits);
            foreach (var (rx, repl) in Rules) text = rx.Replace(text, repl);
            text = Regex.Replace(text, @"\bDB_NAME\s*\(\s*\)", "'" + Database.Replace("'", "''") + "'", RegexOptions.IgnoreCase);
            if (Regex.IsMatch(text, @"sys\.?databases", RegexOptions.IgnoreCase)) RefreshDatabases();
            prms = prms ?? new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);

            int pos = 0;
            foreach (Match m in Special.Matches(text))
            {
                Run(Unmask(text.Substring(pos, m.Index - pos), lits), prms, w);
                pos = m.Index + m.Length;
                if (m.Groups["use"].Success)
                {
                    string old = Database;
                    Use(m.Groups["use"].Value, false);
                    w.EnvChange(1, Database, old);
                    w.Message(false, 5701, 0, $"Changed database context to '{Database}'.");
                }
                else if (m.Groups["bdb"].Success)
                {
                    // Each device gets a whole copy; STATS = n reports the progress of the copy.
                    var files = Regex.Matches(m.Groups["to"].Value, @"\x01\d+\x01|@\w+").Cast<Match>().Select(d => d.Value.StartsWith("@")
                        ? Convert.ToString(prms.TryGetValue(d.Value, out object v) ? v : throw new SqlError($"Must declare the scalar variable \"{d.Value}\".", 137))
                        : Unmask(d.Value, lits).Trim('\'').Replace("''", "'")).ToList();
                    string with = m.Groups["with"].Value;
                    var stats = Regex.Match(with, @"\bSTATS\s*(=\s*(\d+))?", RegexOptions.IgnoreCase);
                    int step = stats.Success ? (stats.Groups[2].Success ? int.Parse(stats.Groups[2].Value) : 10) : 0;
                    Backup(m.Groups["bdb"].Value, files, Regex.IsMatch(with, @"(?<!NO_)\bCOMPRESSION\b", RegexOptions.IgnoreCase), step, w);
                }
                else if (m.Groups["cdb"].Success)
                {
                    string file = FileOf(m.Groups["cdb"].Value, false);
                    if (File.Exists(file)) throw new SqlError($"Database '{Unquote(m.Groups["cdb"].Value)}' already exists. Choose a different database name.", 1801);
                    Native.sqlite3_close_v2(Open(file));
                }
                // Variables of the batch: DECLARE/SET keep the value SQLite computed, IF runs its one statement when true.
                else if (m.Groups["var"].Success) prms[m.Groups["var"].Value] = m.Groups["expr"].Success ? Eval(m.Groups["expr"].Value, lits, prms) : null;
                else if (m.Groups["print"].Success) w?.Message(false, 0, 0, Convert.ToString(Eval(m.Groups["print"].Value, lits, prms), CultureInfo.InvariantCulture));
                else if (Convert.ToInt64(Eval($"CASE WHEN {m.Groups["if"].Value} THEN 1 ELSE 0 END", lits, prms)) == 1)
                    RunBatch(Unmask(m.Groups["then"].Value, lits), prms, w);
                if (!m.Groups["var"].Success && !m.Groups["if"].Success) w?.Done(0, 0, false);
            }
            Run(Unmask(text.Substring(pos), lits), prms, w);
        }

        private ResultSet lastResult;

        private object Eval(string expr, List<string> lits, Dictionary<string, object> prms)
        {
            lastResult = null;
            Run("SELECT " + Unmask(expr, lits), prms, null);
            return lastResult?.Rows.FirstOrDefault()?[0];
        }

        /// <summary>String literals and comments are set aside while the text is translated (N'..' loses its N).</summary>
        private static string Mask(string sql, List<string> lits)
        {
            var sb = new StringBuilder(sql.Length);
            int i = 0;
            while (i < sql.Length)
            {
                char c = sql[i];
                int end = -1;
                if (c == '\'')
                {
                    end = i + 1;
                    while (end < sql.Length && (sql[end] != '\'' || (end + 1 < sql.Length && sql[end + 1] == '\''))) end += sql[end] == '\'' ? 2 : 1;
                    end++;
                }
                else if ((c == 'N' || c == 'n') && i + 1 < sql.Length && sql[i + 1] == '\'' && (i == 0 || !(char.IsLetterOrDigit(sql[i - 1]) || sql[i - 1] == '_'))) { i++; continue; }
                else if (c == '-' && i + 1 < sql.Length && sql[i + 1] == '-') { end = sql.IndexOf('\n', i); if (end < 0) end = sql.Length; }
                else if (c == '/' && i + 1 < sql.Length && sql[i + 1] == '*') { end = sql.IndexOf("*/", i + 2, StringComparison.Ordinal); end = end < 0 ? sql.Length : end + 2; }
                else if (c == '[' || c == '"') { int close = sql.IndexOf(c == '[' ? ']' : '"', i + 1); if (close < 0) close = sql.Length - 1; sb.Append(sql, i, close - i + 1); i = close + 1; continue; }
                if (end < 0) { sb.Append(c); i++; continue; }
                end = Math.Min(end, sql.Length);
                sb.Append('\x01').Append(lits.Count).Append('\x01');
                lits.Add(sql.Substring(i, end - i));
                i = end;
            }
            return sb.ToString();
        }

        private static string Unmask(string text, List<string> lits) =>
            Regex.Replace(text, @"\x01(\d+)\x01", m => lits[int.Parse(m.Groups[1].Value)]);

        /// <summary>Hands statements to SQLite one at a time. A statement that T-SQL lets follow another without ";" gets one.</summary>
        private void Run(string sql, Dictionary<string, object> prms, Tokens w)
        {
            byte[] buf = Encoding.UTF8.GetBytes(sql);
            int pos = 0;
            while (pos < buf.Length)
            {
                IntPtr stmt;
                int rc, next = pos;
                var pin = GCHandle.Alloc(buf, GCHandleType.Pinned);
                try
                {
                    IntPtr start = pin.AddrOfPinnedObject() + pos;
                    rc = Native.sqlite3_prepare_v2(db, start, buf.Length - pos, out stmt, out IntPtr tail);
                    if (rc == Native.OK) next = pos + (int)(tail.ToInt64() - start.ToInt64());
                }
                finally { pin.Free(); }
                if (rc != Native.OK)
                {
                    int off = Native.sqlite3_error_offset(db);
                    if (off > 0 && StartsStatement(buf, pos + off) && Encoding.UTF8.GetString(buf, pos, off).Trim().Length > 0)
                    {
                        var grown = new byte[buf.Length + 1];
                        Array.Copy(buf, grown, pos + off);
                        grown[pos + off] = (byte)';';
                        Array.Copy(buf, pos + off, grown, pos + off + 1, buf.Length - pos - off);
                        buf = grown;
                        continue;
                    }
                    throw Error();
                }
                pos = next;
                if (stmt == IntPtr.Zero) continue;
                try { Bind(stmt, prms); Step(stmt, w); }
                finally { Native.sqlite3_finalize(stmt); }
            }
        }

        private static bool StartsStatement(byte[] buf, int at)
        {
            int end = at;
            while (end < buf.Length && char.IsLetter((char)buf[end])) end++;
            return end > at && StatementStarts.Contains(Encoding.ASCII.GetString(buf, at, end - at));
        }

        private SqlError Error()
        {
            string msg = Native.Utf8(Native.sqlite3_errmsg(db));
            // Only two SQL Server error numbers are imitated: 208 for a missing table and 102 for
            // a syntax error. Any other SQLite error becomes 50000 with SQLite's own message.
            return new SqlError(msg, msg.StartsWith("no such table") ? 208 : msg.Contains("syntax error") ? 102 : 50000);
        }

        private void Bind(IntPtr stmt, Dictionary<string, object> prms)
        {
            int n = Native.sqlite3_bind_parameter_count(stmt);
            for (int i = 1; i <= n; i++)
            {
                string name = Native.Utf8(Native.sqlite3_bind_parameter_name(stmt, i)) ?? "?";
                if (prms == null || !prms.TryGetValue(name, out object v))
                    throw new SqlError($"Must declare the scalar variable \"{name}\".", 137, 15);
                switch (v)
                {
                    case null: case DBNull _: Native.sqlite3_bind_null(stmt, i); break;
                    case bool b: Native.sqlite3_bind_int64(stmt, i, b ? 1 : 0); break;
                    case long l: Native.sqlite3_bind_int64(stmt, i, l); break;
                    case double d: Native.sqlite3_bind_double(stmt, i, d); break;
                    case decimal m:
                        if (decimal.Truncate(m) == m && m >= long.MinValue && m <= long.MaxValue) Native.sqlite3_bind_int64(stmt, i, (long)m);
                        else Native.sqlite3_bind_double(stmt, i, (double)m);
                        break;
                    case byte[] bytes: Native.sqlite3_bind_blob(stmt, i, bytes.Length == 0 ? new byte[1] : bytes, bytes.Length, Native.Transient); break;
                    default:
                        // DateTime values are bound as text to the millisecond and Guids as
                        // upper-case text. SQL Server would store them as datetime and
                        // uniqueidentifier values.
                        string s = v is DateTime dt ? dt.ToString("yyyy-MM-dd HH:mm:ss.fff", CultureInfo.InvariantCulture)
                            : v is Guid g ? g.ToString().ToUpperInvariant() : Convert.ToString(v, CultureInfo.InvariantCulture);
                        Native.sqlite3_bind_text16(stmt, i, s, s.Length * 2, Native.Transient);
                        break;
                }
            }
        }

        private static readonly Regex FirstWord = new Regex(@"^(?:\s+|--[^\n]*\n|/\*.*?\*/)*(\w+)", RegexOptions.Singleline);

        private void Step(IntPtr stmt, Tokens w)
        {
            int cols = Native.sqlite3_column_count(stmt);
            var rs = new ResultSet { Names = new string[cols], DeclTypes = new string[cols] };
            for (int c = 0; c < cols; c++)
            {
                string name = Native.Utf8(Native.sqlite3_column_name(stmt, c)) ?? "";
                // An expression without an alias has no name in SQL Server (a DataTable calls it Column1).
                if (Native.sqlite3_column_table_name(stmt, c) == IntPtr.Zero && Regex.IsMatch(name, @"[()'*+\-/,.|]|^\d+$")) name = "";
                rs.Names[c] = name;
                rs.DeclTypes[c] = Native.Utf8(Native.sqlite3_column_decltype(stmt, c));
            }
            int rc;
            while ((rc = Native.sqlite3_step(stmt)) == Native.ROW)
            {
                if (cols == 0) continue;
                var row = new object[cols];
                for (int c = 0; c < cols; c++)
                {
                    switch (Native.sqlite3_column_type(stmt, c))
                    {
                        // Values are read only as long, double, string, byte array or null. The
                        // form follows SQLite's storage class for each value, not the declared
                        // column type, so int, bit, decimal and datetime columns arrive in one of
                        // these forms.
                        case 1: row[c] = Native.sqlite3_column_int64(stmt, c); break;
                        case 2: row[c] = Native.sqlite3_column_double(stmt, c); break;
                        case 3: row[c] = Marshal.PtrToStringUni(Native.sqlite3_column_text16(stmt, c), Native.sqlite3_column_bytes16(stmt, c) / 2); break;
                        case 4:
                            var b = new byte[Native.sqlite3_column_bytes(stmt, c)];
                            if (b.Length > 0) Marshal.Copy(Native.sqlite3_column_blob(stmt, c), b, 0, b.Length);
                            row[c] = b;
                            break;
                        default: row[c] = null; break;
                    }
                }
                rs.Rows.Add(row);
            }
            if (rc != Native.DONE) throw Error();
            if (cols > 0) lastResult = rs;
            if (w == null) return;
            if (cols > 0)
            {
                w.Result(rs);
                w.Done(0xC1, rs.Rows.Count, true);
                return;
            }
            string verb = FirstWord.Match(Native.Utf8(Native.sqlite3_sql(stmt)) ?? "").Groups[1].Value.ToUpperInvariant();
            // Only INSERT, REPLACE, DELETE and UPDATE report a row count. Other statements without
            // columns, such as CREATE, report none.
            int cmd = verb == "INSERT" || verb == "REPLACE" ? 0xC3 : verb == "DELETE" ? 0xC4 : verb == "UPDATE" ? 0xC5 : 0;
            w.Done(cmd, cmd != 0 ? Native.sqlite3_changes(db) : 0, cmd != 0);
        }

        /// <summary>Plain statements of the session itself (transaction requests, catalog upkeep).</summary>
        public void Execute(string sql) => Run(sql, null, null);
        #endregion
    }
}
