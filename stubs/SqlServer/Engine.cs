// Stand-in for SQL Server: runs the T-SQL this code base sends on SQLite files,
// one file per database, and writes the answers as TDS tokens (COLMETADATA/TABNAME/COLINFO/ROW/DONE/ERROR).
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using Microsoft.Data.Sqlite;

namespace SqlServerStandIn
{
    /// <summary>
    /// Runs T-SQL batches and RPC procedure calls against one SQLite file per database. Text is
    /// lexed and split into statements; some commands are handled directly, and the rest are
    /// rewritten into SQLite SQL. Result sets are sent back as TDS tokens built from SQLite's
    /// schema and values. Unlike SQL Server, only a small part of T-SQL is understood: other syntax
    /// goes to SQLite unchanged, and SQLite's errors are mapped to a few SQL Server error numbers.
    /// </summary>
    enum TokenKind { Id, QId, Str, Num, Param, Var, Op }

    class Token
    {
        public TokenKind K; public string S;
        public Token(TokenKind k, string s) { K = k; S = s; }
        public bool Is(string x) => (K == TokenKind.Id || K == TokenKind.Op) && string.Equals(S, x, StringComparison.OrdinalIgnoreCase);
        public bool Name => K == TokenKind.Id || K == TokenKind.QId;
    }

    class Col { public string Name, Type = "nvarchar", Table, Base; public int Len = 4000, Prec, Scale; public bool Null = true, Ident, Key, Upd; }

    class SqlErr : Exception { public int N; public SqlErr(int n, string m) : base(m) { N = n; } }

    class Engine
    {
        const string DtFmt = "yyyy-MM-dd HH:mm:ss.fff";
        static readonly CultureInfo Inv = CultureInfo.InvariantCulture;
        static readonly Regex DtRe = new Regex(@"^\d{4}-\d\d-\d\d \d\d:\d\d:\d\d\.\d{3}$");
        static Encoding Ansi => Encoding.GetEncoding(1252);
        static readonly object DbLock = new object();
        static readonly StringComparison IC = StringComparison.OrdinalIgnoreCase;

        public string Db;
        SqliteConnection conn; SqliteTransaction tx; long? lastIdentity; bool fmtOnly, browse; long schemaVer = -1;
        readonly Dictionary<string, Dictionary<string, (string type, bool notNull, int pk)>> tables = new(StringComparer.OrdinalIgnoreCase);
        Dictionary<string, string> colTypes;

        // ---------- databases (files) ----------
        public static string DbFile(string name)
        {
            if (name.Equals("master", IC)) return Path.Combine(Program.DataDir, "master.db");
            return Directory.GetFiles(Program.DataDir, "*.db").FirstOrDefault(f => Path.GetFileNameWithoutExtension(f).Equals(name, IC));
        }
        static IEnumerable<string> UserDbs() => Directory.GetFiles(Program.DataDir, "*.db").Select(Path.GetFileNameWithoutExtension).Where(n => !n.Equals("master", IC)).OrderBy(n => n);

        public void Use(TokenWriter w, string name)
        {
            var f = DbFile(name) ?? throw new SqlErr(911, $"Database '{name}' does not exist. Make sure that the name is entered correctly.");
            Close();
            conn = new SqliteConnection(new SqliteConnectionStringBuilder { DataSource = f, Pooling = false }.ToString());
            conn.Open();
            conn.CreateFunction("GETDATE", () => Dt(DateTime.Now));
            // OBJECTPROPERTY gives 1 for any object id and any property name, unlike SQL Server,
            // which evaluates the property and gives NULL for an unknown object or property.
            conn.CreateFunction("OBJECTPROPERTY", (long id, string p) => 1L);
            string old = Db ?? "master";
            Db = name.Equals("master", IC) ? "master" : Path.GetFileNameWithoutExtension(f);
            tables.Clear(); colTypes = null; schemaVer = -1;
            w.EnvS(1, Db, old);
            w.Msg(0xAB, 5701, 0, $"Changed database context to '{Db}'.");
        }

        public void Reset(string db) { Rollback(); fmtOnly = browse = false; if (!db.Equals(Db, IC)) Use(new TokenWriter(), db); }
        public void Close() { tx?.Dispose(); tx = null; conn?.Dispose(); conn = null; }
        public void Begin() { tx ??= conn.BeginTransaction(); }
        public void Commit() { tx?.Commit(); tx = null; }
        /// <summary>
        /// ROLLBACK with no open transaction does nothing here, whereas SQL Server raises error
        /// 3903.
        /// </summary>
        public void Rollback() { tx?.Rollback(); tx = null; }

        // ---------- batches ----------
        public bool Batch(TokenWriter w, string sql, Dictionary<string, object> prms, bool inProc)
        {
            int tok = inProc ? 0xFF : 0xFD, more = inProc ? 1 : 0;
            try
            {
                var stmts = Split(Lex(sql));
                for (int i = 0; i < stmts.Count; i++)
                {
                    bool last = i == stmts.Count - 1;
                    var r = Exec(w, stmts[i], prms);
                    if (r != null) w.Done(tok, (last ? more : 1) | 0x10, r.Value.cmd, r.Value.n);
                    else if (last) w.Done(tok, more, 0, 0);
                }
                if (stmts.Count == 0) w.Done(tok, more, 0, 0);
                return true;
            }
            catch (Exception ex) { Error(w, ex); w.Done(tok, more | 2, 0, 0); return false; }
        }

        public bool Proc(TokenWriter w, string name, List<KeyValuePair<string, object>> ps, bool inProc)
        {
            try
            {
                var (sql, p) = ProcSql(name, ps.Select(x => x.Value).ToList());
                w.Done(inProc ? 0xFF : 0xFD, (inProc ? 1 : 0) | 0x10, 0xC1, Select(w, sql, p).n);
                return true;
            }
            catch (Exception ex) { Error(w, ex); w.Done(inProc ? 0xFF : 0xFD, 3, 0, 0); return false; }
        }

        static void Error(TokenWriter w, Exception ex)
        {
            // SQLite errors not matched below, and other failures, keep number 50000. SQL Server
            // uses that number for user-raised messages, not for its own errors.
            int n = 50000; string m = ex.Message; Match g;
            if (ex is SqlErr se) n = se.N;
            else if (ex is SqliteException)
            {
                if ((g = Regex.Match(m, @"no such table: (?:\w+\.)?([^']+)")).Success) { n = 208; m = $"Invalid object name '{g.Groups[1].Value}'."; }
                else if ((g = Regex.Match(m, @"no such column: (?:\w+\.)?([^']+)")).Success) { n = 207; m = $"Invalid column name '{g.Groups[1].Value}'."; }
                else if ((g = Regex.Match(m, @"table (\S+) already exists")).Success) { n = 2714; m = $"There is already an object named '{g.Groups[1].Value.Trim('"')}' in the database."; }
                else if ((g = Regex.Match(m, @"UNIQUE constraint failed: (\w+)")).Success) { n = 2627; m = $"Violation of PRIMARY KEY constraint. Cannot insert duplicate key in object 'dbo.{g.Groups[1].Value}'."; }
                else if ((g = Regex.Match(m, @"NOT NULL constraint failed: (\w+)\.(\w+)")).Success) { n = 515; m = $"Cannot insert the value NULL into column '{g.Groups[2].Value}', table '{g.Groups[1].Value}'; column does not allow nulls."; }
                else if ((g = Regex.Match(m, "near \"([^\"]*)\": syntax error")).Success) { n = 102; m = $"Incorrect syntax near '{g.Groups[1].Value}'."; }
            }
            else if (!(ex is FormatException || ex is InvalidCastException || ex is OverflowException)) Console.WriteLine("stand-in error: " + ex);
            w.Msg(0xAA, n, 16, m);
        }

        (int cmd, long n)? Exec(TokenWriter w, List<Token> ts, Dictionary<string, object> prms)
        {
            string kw = ts[0].S.ToUpperInvariant(), second = ts.Count > 1 ? ts[1].S : "", third = ts.Count > 2 ? ts[2].S : "";
            var v = (long)Scalar("PRAGMA schema_version");
            if (v != schemaVer) { tables.Clear(); colTypes = null; schemaVer = v; }
            switch (kw)
            {
                case "SET":
                    // SET options other than FMTONLY and NO_BROWSETABLE are accepted and ignored,
                    // whereas SQL Server applies them.
                    if (ts[1].Is("FMTONLY")) fmtOnly = ts[^1].Is("ON");
                    else if (ts[1].Is("NO_BROWSETABLE")) browse = ts[^1].Is("ON");
                    return null;
                case "USE": Use(w, second); return null;
                case "BEGIN": Begin(); return null;
                case "COMMIT": Commit(); return null;
                case "ROLLBACK": Rollback(); return null;
                case "CREATE" when ts[1].Is("DATABASE"): CreateDb(third); return null;
                case "DROP" when ts[1].Is("DATABASE"): DropDb(third); return null;
                // ALTER DATABASE only checks that the database file exists; every option in the
                // statement is ignored.
                case "ALTER" when ts[1].Is("DATABASE"):
                    if (DbFile(third) == null) throw new SqlErr(5011, $"User does not have permission to alter database '{third}', the database does not exist, or the database is not in a state that allows access checks.");
                    return null;
                case "BACKUP":
                    {
                        // BACKUP copies the SQLite file to the target path instead of writing a
                        // SQL Server backup set, so SQL Server could not restore the result.
                        var to = ts[ts.FindIndex(x => x.Is("=")) + 1];
                        var path = to.K == TokenKind.Param ? prms?[to.S] as string : to.S;
                        File.Copy(DbFile(third) ?? throw new SqlErr(911, $"Database '{third}' does not exist."), path, true);
                        return null;
                    }
                case "EXEC": case "EXECUTE":
                    {
                        var args = ts.Skip(2).Where(x => !x.Is(",")).Select(x => x.K == TokenKind.Param ? prms?[x.S] : x.K == TokenKind.Num ? double.Parse(x.S, Inv) : (object)x.S).ToList();
                        var (sql, p) = ProcSql(second, args);
                        return Select(w, sql, p);
                    }
                case "CREATE" when ts[1].Is("TABLE"): CreateTable(ts); return null;
            }
            if (fmtOnly && kw != "SELECT") return null;
            var text = Translate(ts);
            if (kw == "SELECT") return Select(w, text, prms);
            long n;
            using (var cmd = Cmd(text, prms)) n = cmd.ExecuteNonQuery();
            if (kw == "INSERT" && Identity(ts[1].Is("INTO") ? third : second)) lastIdentity = (long)Scalar("SELECT last_insert_rowid()");
            if (kw != "INSERT" && kw != "UPDATE" && kw != "DELETE") return null;
            return (kw == "INSERT" ? 0xC3 : kw == "DELETE" ? 0xC4 : 0xC5, n);
        }

        SqliteCommand Cmd(string sql, Dictionary<string, object> prms)
        {
            var c = conn.CreateCommand();
            c.CommandText = sql; c.Transaction = tx;
            if (prms != null) foreach (var kv in prms) c.Parameters.AddWithValue(kv.Key.ToLowerInvariant(), Bind(kv.Value));
            return c;
        }
        object Scalar(string sql, Dictionary<string, object> p = null) { using var c = Cmd(sql, p); return c.ExecuteScalar(); }
        void Run(string sql, Dictionary<string, object> p = null) { using var c = Cmd(sql, p); c.ExecuteNonQuery(); }

        static object Bind(object v) => v switch
        {
            null => DBNull.Value,
            DateTime d => Dt(d),
            decimal m => (double)m,
            bool b => b ? 1L : 0L,
            _ => v
        };

        // datetime kept as sortable text, rounded to SQL Server's 1/300 s
        static string Dt(DateTime d)
        {
            long t = (long)Math.Round(d.TimeOfDay.Ticks / 10000.0 * 0.3, MidpointRounding.AwayFromZero);
            return d.Date.AddMilliseconds(Math.Round(t * 10 / 3.0)).ToString(DtFmt, Inv);
        }

        // ---------- catalog ----------
        Dictionary<string, (string type, bool notNull, int pk)> Info(string t)
        {
            if (tables.TryGetValue(t, out var d)) return d;
            d = new(StringComparer.OrdinalIgnoreCase);
            using (var c = Cmd($"PRAGMA table_info(\"{t.Replace("\"", "\"\"")}\")", null))
            using (var r = c.ExecuteReader())
                while (r.Read()) d[r.GetString(1)] = (r.GetString(2), r.GetInt64(3) != 0, (int)r.GetInt64(5));
            if (d.Count > 0) tables[t] = d;
            return d;
        }
        bool Identity(string t) => Info(t).Values.Any(x => x.type == "INTEGER" && x.pk > 0);

        Dictionary<string, string> ColTypes()
        {
            if (colTypes != null) return colTypes;
            var names = new List<string>();
            using (var c = Cmd("SELECT name FROM sqlite_master WHERE type = 'table'", null))
            using (var r = c.ExecuteReader()) while (r.Read()) names.Add(r.GetString(0));
            colTypes = new(StringComparer.OrdinalIgnoreCase);
            foreach (var n in names) foreach (var kv in Info(n)) colTypes.TryAdd(kv.Key, kv.Value.type.ToLowerInvariant());
            return colTypes;
        }

        void CreateDb(string name)
        {
            lock (DbLock)
            {
                if (DbFile(name) != null || new[] { "tempdb", "model", "msdb" }.Contains(name, StringComparer.OrdinalIgnoreCase))
                    throw new SqlErr(1801, $"Database '{name}' already exists. Choose a different database name.");
                if (name == "" || name.IndexOfAny(Path.GetInvalidFileNameChars()) >= 0 || name.StartsWith(".")) throw new SqlErr(102, $"Incorrect syntax near '{name}'.");
                using var c = new SqliteConnection(new SqliteConnectionStringBuilder { DataSource = Path.Combine(Program.DataDir, name + ".db"), Pooling = false }.ToString());
                c.Open();
                using var cmd = c.CreateCommand();
                cmd.CommandText = "PRAGMA user_version = 1";
                cmd.ExecuteNonQuery();
            }
        }

        void DropDb(string name)
        {
            lock (DbLock)
            {
                var f = DbFile(name);
                if (f == null || name.Equals("master", IC)) throw new SqlErr(3701, $"Cannot drop the database '{name}', because it does not exist or you do not have permission.");
                // Only this session's current database counts as in use; SQL Server refuses the
                // drop while any connection uses the database.
                if (name.Equals(Db, IC)) throw new SqlErr(3702, $"Cannot drop database \"{name}\" because it is currently in use.");
                File.Delete(f); File.Delete(f + "-journal");
            }
        }

        void CreateTable(List<Token> ts)
        {
            var name = ts[2];
            if ((long)Scalar("SELECT count(*) FROM sqlite_master WHERE name = @n COLLATE NOCASE", new() { ["@n"] = name.S }) > 0)
                throw new SqlErr(2714, $"There is already an object named '{name.S}' in the database.");
            var items = new List<List<Token>> { new() };
            int depth = 0;
            for (int i = 4; i < ts.Count; i++)
            {
                if (ts[i].Is("(")) depth++;
                if (ts[i].Is(")") && depth-- == 0) break;
                if (ts[i].Is(",") && depth == 0) items.Add(new()); else items[^1].Add(ts[i]);
            }
            var outs = new List<string>();
            foreach (var it in items.Where(x => x.Count > 0))
            {
                it.RemoveAll(x => x.Is("CLUSTERED") || x.Is("NONCLUSTERED"));
                if (new[] { "CONSTRAINT", "PRIMARY", "UNIQUE", "FOREIGN", "CHECK" }.Any(k => it[0].Is(k))) { outs.Add(Emit(it)); continue; }
                string type = it[1].S.ToLowerInvariant(); int k = 2;
                if (k < it.Count && it[k].Is("("))
                {
                    int e = it.FindIndex(k, x => x.Is(")"));
                    type += "(" + string.Join(",", it.GetRange(k + 1, e - k - 1).Where(x => !x.Is(",")).Select(x => x.S.Equals("max", IC) ? "-1" : x.S)) + ")";
                    k = e + 1;
                }
                var rest = it.Skip(k).ToList();
                int id = rest.FindIndex(x => x.Is("IDENTITY"));
                if (id >= 0)
                {
                    rest.RemoveRange(id, id + 1 < rest.Count && rest[id + 1].Is("(") ? rest.FindIndex(id, x => x.Is(")")) - id + 1 : 1);
                    type = "INTEGER";
                    int pk = rest.FindIndex(x => x.Is("PRIMARY"));
                    if (pk < 0) { rest.AddRange(Lex("PRIMARY KEY")); pk = rest.Count - 2; }
                    rest.Insert(pk + 2, new Token(TokenKind.Id, "AUTOINCREMENT"));
                }
                // NOCASE makes comparisons case-insensitive, as in SQL Server's default collation.
                // SQLite folds only ASCII letters, though, so accented letters still compare
                // case-sensitively here.
                outs.Add(Emit(it.Take(1)) + " " + type + (Regex.IsMatch(type, "char|text") ? " COLLATE NOCASE " : " ") + Emit(rest));
            }
            Run($"CREATE TABLE {Emit(new[] { name })} ({string.Join(", ", outs)})");
            tables.Clear(); colTypes = null;
        }

        // system tables the code reads, made as temp tables from the data folder
        void SysTables(string sql)
        {
            var l = sql.ToLowerInvariant();
            if (l.Contains("sysdatabases"))
                Temp("sysdatabases(name varchar(128) COLLATE NOCASE, dbid smallint, crdate datetime, filename nvarchar(260))",
                    new[] { "master", "tempdb", "model", "msdb" }.Concat(UserDbs()).Select((n, i) => new object[] { n, i + 1, Dt(File.GetCreationTime(DbFile(n) ?? Program.DataDir)), DbFile(n) ?? Path.Combine(Program.DataDir, n + ".db") }));
            if (l.Contains("syslogins"))
                Temp("syslogins(name varchar(128) COLLATE NOCASE, loginname varchar(128) COLLATE NOCASE, dbname varchar(128), sysadmin int)", new[] { new object[] { Program.Login, Program.Login, "master", 1 } });
            if (l.Contains("sysfiles"))
                Temp("sysfiles(fileid smallint, groupid smallint, size int, maxsize int, growth int, status int, name varchar(128), filename nvarchar(260))",
                    new[] { new object[] { 1, 1, new FileInfo(DbFile(Db)).Length / 8192, -1, 10, 2, Db, DbFile(Db) } });
            if (l.Contains("sysobjects"))
            {
                var rows = new List<object[]>();
                using (var c = Cmd("SELECT rowid, name FROM main.sqlite_master WHERE type = 'table' AND name NOT LIKE 'sqlite%'", null))
                using (var r = c.ExecuteReader()) while (r.Read()) rows.Add(new object[] { r.GetInt64(0), r.GetString(1), "U", "U" });
                Temp("sysobjects(id int, name varchar(128) COLLATE NOCASE, xtype char(2), type char(2))", rows);
            }
        }

        void Temp(string def, IEnumerable<object[]> rows)
        {
            var name = def.Substring(0, def.IndexOf('('));
            Run($"DROP TABLE IF EXISTS temp.{name}");
            Run($"CREATE TEMP TABLE {def}");
            foreach (var row in rows)
                Run($"INSERT INTO temp.{name} VALUES ({string.Join(",", row.Select((_, i) => "@a" + i))})", row.Select((x, i) => (x, i)).ToDictionary(p => "@a" + p.i, p => p.x));
        }

        (string, Dictionary<string, object>) ProcSql(string name, List<object> args)
        {
            object[] vals; string[] names;
            // Only these three procedures exist; any other name, including common system
            // procedures, ends in error 2812.
            switch (name.ToLowerInvariant())
            {
                case "xp_fixeddrives":
                    names = new[] { "drive", "MB free" };
                    vals = new object[] { "C", new DriveInfo(Program.DataDir).AvailableFreeSpace / 1048576 };
                    break;
                case "sp_helpdb":
                    {
                        // Called without a name, SQL Server's sp_helpdb lists every database; here
                        // it describes only the current one. With a name, the second result set
                        // with file details is not sent, and dbid is always 5.
                        var db = args.Count > 0 && args[0] is string s ? s : Db;
                        var f = DbFile(db) ?? throw new SqlErr(15010, $"The database '{db}' does not exist. Supply a valid database name. To see available databases, use sys.databases.");
                        names = new[] { "name", "db_size", "owner", "dbid", "created", "status", "compatibility_level" };
                        vals = new object[] { db, string.Format(Inv, "{0,14:0.00} MB", new FileInfo(f).Length / 1048576.0), Program.Login, 5, File.GetCreationTime(f).ToString("MMM d yyyy", Inv), "Status=ONLINE", 150 };
                        break;
                    }
                case "sp_helpfile":
                    names = new[] { "name", "fileid", "filename", "filegroup", "size", "maxsize", "growth", "usage" };
                    vals = new object[] { Db, 1, DbFile(Db), "PRIMARY", new FileInfo(DbFile(Db)).Length / 1024 + " KB", "Unlimited", "10%", "data only" };
                    break;
                default: throw new SqlErr(2812, $"Could not find stored procedure '{name}'.");
            }
            return ("SELECT " + string.Join(", ", names.Select((n, i) => $"@a{i} AS \"{n}\"")), vals.Select((x, i) => (x, i)).ToDictionary(p => "@a" + p.i, p => p.x));
        }

        // ---------- SELECT and its tokens ----------
        (int cmd, long n) Select(TokenWriter w, string sql, Dictionary<string, object> prms)
        {
            SysTables(sql);
            var cols = new List<Col>(); var rows = new List<object[]>();
            using (var cmd = Cmd(sql, prms))
            using (var r = cmd.ExecuteReader())
            {
                var st = r.GetSchemaTable();
                for (int i = 0; i < r.FieldCount; i++)
                {
                    var c = new Col { Name = r.GetName(i) };
                    var bt = st.Rows[i]["BaseTableName"] as string; var bc = st.Rows[i]["BaseColumnName"] as string;
                    if (!string.IsNullOrEmpty(bt) && Info(bt).TryGetValue(bc, out var ci))
                    {
                        c.Table = bt; c.Base = bc; SetType(c, ci.type);
                        c.Key = ci.pk > 0; c.Ident = ci.type == "INTEGER" && c.Key; c.Null = !ci.notNull && !c.Key; c.Upd = !c.Ident;
                    }
                    else if (!Regex.IsMatch(c.Name, @"^[A-Za-z_#][\w#$]*$")) c.Name = "";
                    cols.Add(c);
                }
                while (r.Read()) { var a = new object[r.FieldCount]; r.GetValues(a); rows.Add(a); }
            }
            for (int i = 0; i < cols.Count; i++) if (rows.Any(x => x[i] is DBNull)) cols[i].Null = true; // outer joins
            // Columns not traced to a table column are typed from their values, not from the
            // expression as SQL Server types them. When there are no rows, such a column stays
            // nvarchar(4000).
            for (int i = 0; i < cols.Count; i++) if (cols[i].Table == null) Infer(cols[i], rows.Select(x => x[i]).Where(x => !(x is DBNull)).ToList());
            w.B(0x81); w.U16(cols.Count);
            foreach (var c in cols)
            {
                w.I32(0); w.U16((c.Null ? 1 : 0) | (c.Upd ? 8 : 0) | (c.Ident ? 0x10 : 0)); // usUpdateable 2 = unknown, as SQL Server sends it
                int fixedType = c.Null ? 0 : Array.IndexOf(FixedNames, c.Type);
                if (fixedType > 0) { w.B(FixedTypes[fixedType]); w.BVar(c.Name); continue; } // NOT NULL columns go as fixed types, like SQL Server
                switch (c.Type)
                {
                    case "int": w.B(0x26); w.B(4); break;
                    case "bigint": w.B(0x26); w.B(8); break;
                    case "smallint": w.B(0x26); w.B(2); break;
                    case "tinyint": w.B(0x26); w.B(1); break;
                    case "bit": w.B(0x68); w.B(1); break;
                    case "datetime": w.B(0x6F); w.B(8); break;
                    case "money": w.B(0x6E); w.B(8); break;
                    case "decimal": w.B(0x6A); w.B(17); w.B(c.Prec); w.B(c.Scale); break;
                    case "float": w.B(0x6D); w.B(8); break;
                    case "text": case "ntext":
                        w.B(c.Type == "text" ? 0x23 : 0x63); w.I32(int.MaxValue); w.Bytes(TokenWriter.Collation);
                        w.B(c.Table == null ? 0 : 1); if (c.Table != null) w.UsVar(c.Table);
                        break;
                    case "varchar": w.B(0xA7); w.U16(c.Len); w.Bytes(TokenWriter.Collation); break;
                    default: w.B(0xE7); w.U16(c.Len * 2); w.Bytes(TokenWriter.Collation); break;
                }
                w.BVar(c.Name);
            }
            if (browse)
            {
                var tabs = cols.Where(c => c.Table != null).Select(c => c.Table).Distinct(StringComparer.OrdinalIgnoreCase).ToList();
                w.Tok(0xA4, t => { foreach (var tab in tabs) { t.B(1); t.UsVar(tab); } });
                w.Tok(0xA5, t =>
                {
                    for (int i = 0; i < cols.Count; i++)
                    {
                        var c = cols[i]; bool diff = c.Base != null && c.Base != c.Name;
                        t.B(i + 1); t.B(c.Table == null ? 0 : tabs.FindIndex(x => x.Equals(c.Table, IC)) + 1);
                        t.B((c.Table == null ? 4 : 0) | (c.Key ? 8 : 0) | (diff ? 0x20 : 0));
                        if (diff) t.BVar(c.Base);
                    }
                });
            }
            if (fmtOnly) return (0xC1, 0);
            foreach (var row in rows) { w.B(0xD1); for (int i = 0; i < cols.Count; i++) Value(w, cols[i], row[i]); }
            return (0xC1, rows.Count);
        }

        static readonly string[] FixedNames = { "", "int", "bigint", "smallint", "tinyint", "bit", "datetime", "money", "float" };
        static readonly int[] FixedTypes = { 0, 0x38, 0x7F, 0x34, 0x30, 0x32, 0x3D, 0x3C, 0x3E };

        static void SetType(Col c, string decl)
        {
            var m = Regex.Match(decl.ToLowerInvariant(), @"^\s*(\w+)\s*(?:\(\s*(-?\w+)\s*(?:,\s*(\d+))?\s*\))?");
            string t = m.Groups[1].Value, a = m.Groups[2].Value;
            switch (t)
            {
                case "integer": case "int": c.Type = "int"; break;
                case "bigint": case "smallint": case "tinyint": case "bit": case "datetime": case "float": case "text": case "ntext": c.Type = t; break;
                case "smalldatetime": c.Type = "datetime"; break;
                case "real": c.Type = "float"; break;
                case "money": case "smallmoney": c.Type = "money"; c.Prec = 19; c.Scale = 4; break;
                case "decimal": case "numeric": c.Type = "decimal"; c.Prec = a == "" ? 18 : int.Parse(a); c.Scale = m.Groups[3].Value == "" ? 0 : int.Parse(m.Groups[3].Value); break;
                case "varchar": case "char": case "nvarchar": case "nchar":
                    bool n = t[0] == 'n';
                    c.Len = a == "" ? 1 : int.Parse(a);
                    c.Type = c.Len < 1 || c.Len > (n ? 4000 : 8000) ? (n ? "ntext" : "text") : n ? "nvarchar" : "varchar";
                    break;
                default: c.Type = "nvarchar"; c.Len = 4000; break;
            }
        }

        static void Infer(Col c, List<object> v)
        {
            if (v.Count == 0) return; // no rows to tell by: text (the default), which also holds what later rows bring
            if (v.Any(x => x is long) && v.All(x => x is long || x is string s && long.TryParse(s, out _)))
                c.Type = v.All(x => Convert.ToInt64(x, Inv) is >= int.MinValue and <= int.MaxValue) ? "int" : "bigint";
            else if (v.All(x => x is long || x is double)) c.Type = "float";
            else if (v.All(x => x is string s && DtRe.IsMatch(s))) c.Type = "datetime";
            else { c.Len = Math.Max(1, v.Max(x => Convert.ToString(x, Inv).Length)); c.Type = c.Len > 4000 ? "ntext" : "nvarchar"; }
        }

        static void Value(TokenWriter w, Col c, object v)
        {
            if (v is DBNull) v = null;
            if (!c.Null && Array.IndexOf(FixedNames, c.Type) > 0)
            {
                var f = new TokenWriter(); Value(f, new Col { Type = c.Type }, v ?? 0L);
                var b = f.M.ToArray(); w.M.Write(b, 1, b.Length - 1); // drop the length byte
                return;
            }
            try
            {
                switch (c.Type)
                {
                    case "int": case "bigint": case "smallint": case "tinyint": case "bit":
                        {
                            int n = c.Type switch { "int" => 4, "bigint" => 8, "smallint" => 2, _ => 1 };
                            if (v == null) { w.B(0); break; }
                            long x = v is double d ? (long)d : Convert.ToInt64(v is string s ? decimal.Parse(s, Inv) : v, Inv);
                            w.B(n); for (int i = 0; i < n; i++) w.B((int)(x >> (8 * i)));
                            break;
                        }
                    case "datetime":
                        {
                            if (v == null) { w.B(0); break; }
                            var d = v is string s ? (DateTime.TryParseExact(s, DtFmt, Inv, DateTimeStyles.None, out var e) ? e : DateTime.Parse(s, Inv)) : Convert.ToDateTime(v, Inv);
                            int days = (d.Date - new DateTime(1900, 1, 1)).Days;
                            long t = (long)Math.Round(d.TimeOfDay.Ticks / 10000.0 * 0.3, MidpointRounding.AwayFromZero);
                            if (t >= 25920000) { days++; t = 0; }
                            w.B(8); w.I32(days); w.I32((int)t);
                            break;
                        }
                    case "money":
                        {
                            if (v == null) { w.B(0); break; }
                            long x = (long)Math.Round(Dec(v) * 10000m);
                            w.B(8); w.I32((int)(x >> 32)); w.I32((int)x);
                            break;
                        }
                    case "decimal":
                        {
                            if (v == null) { w.B(0); break; }
                            var d = Math.Round(Dec(v), c.Scale);
                            var bits = decimal.GetBits(decimal.Truncate(Math.Abs(d) * (decimal)Math.Pow(10, c.Scale)));
                            w.B(17); w.B(d < 0 ? 0 : 1); w.I32(bits[0]); w.I32(bits[1]); w.I32(bits[2]); w.I32(0);
                            break;
                        }
                    case "float":
                        if (v == null) { w.B(0); break; }
                        w.B(8); w.Bytes(BitConverter.GetBytes(Convert.ToDouble(v, Inv)));
                        break;
                    case "text": case "ntext":
                        {
                            if (v == null) { w.B(0); break; }
                            var b = (c.Type == "text" ? Ansi : Encoding.Unicode).GetBytes(Convert.ToString(v, Inv));
                            w.B(16); w.Bytes(new byte[24]); w.I32(b.Length); w.Bytes(b);
                            break;
                        }
                    default:
                        {
                            if (v == null) { w.U16(0xFFFF); break; }
                            var b = (c.Type == "varchar" ? Ansi : Encoding.Unicode).GetBytes(Convert.ToString(v, Inv));
                            w.U16(b.Length); w.Bytes(b);
                            break;
                        }
                }
            }
            catch (Exception e) when (e is FormatException || e is InvalidCastException || e is OverflowException) { Value(w, c, null); }
        }

        static decimal Dec(object v) => v is double d ? (decimal)d : Convert.ToDecimal(v, Inv);

        // ---------- RPC parameter values (TYPE_INFO + value) ----------
        public static object ReadValue(RequestReader r)
        {
            int type = r.B();
            long Int(int n) { long x = 0; for (int i = 0; i < n; i++) x |= (long)r.B() << (8 * i); return n switch { 1 => x, 2 => (short)x, 4 => (int)x, _ => x }; }
            switch (type)
            {
                case 0x30: return Int(1);
                case 0x34: return Int(2);
                case 0x38: return Int(4);
                case 0x7F: return Int(8);
                case 0x32: return (long)r.B();
                case 0x26: case 0x68: { r.B(); int n = r.B(); return n == 0 ? null : Int(n); }
                case 0x6D: case 0x3B: case 0x3E:
                    {
                        int n = type == 0x6D ? (r.B() > 0 ? r.B() : 0) : type == 0x3B ? 4 : 8;
                        if (n == 0) return null;
                        var b = r.Take(n); return n == 4 ? BitConverter.ToSingle(b) : BitConverter.ToDouble(b);
                    }
                case 0x6E: case 0x3C: case 0x7A:
                    {
                        int n = type == 0x6E ? (r.B() > 0 ? r.B() : 0) : type == 0x3C ? 8 : 4;
                        if (n == 0) return null;
                        if (n == 4) return r.I32() / 10000m;
                        long hi = r.I32(); uint lo = (uint)r.I32();
                        return (hi << 32 | lo) / 10000m;
                    }
                case 0x6A: case 0x6C:
                    {
                        r.B(); r.B(); int scale = r.B(), n = r.B();
                        if (n == 0) return null;
                        bool pos = r.B() == 1; var mag = r.Take(n - 1); Array.Resize(ref mag, 16);
                        return new decimal(BitConverter.ToInt32(mag, 0), BitConverter.ToInt32(mag, 4), BitConverter.ToInt32(mag, 8), !pos, (byte)scale);
                    }
                case 0x6F: case 0x3D: case 0x3A:
                    {
                        int n = type == 0x6F ? (r.B() > 0 ? r.B() : 0) : type == 0x3D ? 8 : 4;
                        if (n == 0) return null;
                        var baseDate = new DateTime(1900, 1, 1);
                        if (n == 4) { int dd = r.U16(), mm = r.U16(); return baseDate.AddDays(dd).AddMinutes(mm); }
                        int days = r.I32(); uint t = (uint)r.I32();
                        return baseDate.AddDays(days).AddMilliseconds(Math.Round(t * 10 / 3.0));
                    }
                case 0x28: case 0x2A:
                    {
                        int scale = type == 0x2A ? r.B() : 0, n = r.B();
                        if (n == 0) return null;
                        long time = 0; for (int i = 0; i < n - 3; i++) time |= (long)r.B() << (8 * i);
                        int days = r.B() | r.B() << 8 | r.B() << 16;
                        return new DateTime(1, 1, 1).AddDays(days).AddTicks(time * (long)Math.Pow(10, 7 - scale));
                    }
                case 0xE7: case 0xA7: case 0xEF: case 0xAF:
                    {
                        int max = r.U16(); r.Take(5);
                        var enc = type == 0xE7 || type == 0xEF ? Encoding.Unicode : Ansi;
                        if (max != 0xFFFF) { int n = r.U16(); return n == 0xFFFF ? null : enc.GetString(r.Take(n)); }
                        long total = BitConverter.ToInt64(r.Take(8)); if (total == -1) return null;
                        var ms = new MemoryStream();
                        for (int n; (n = r.I32()) != 0;) ms.Write(r.Take(n));
                        return enc.GetString(ms.ToArray());
                    }
                case 0x63: case 0x23:
                    {
                        r.I32(); r.Take(5);
                        int n = r.I32();
                        return n == -1 ? null : (type == 0x63 ? Encoding.Unicode : Ansi).GetString(r.Take(n));
                    }
                case 0xA5: case 0xAD: { r.U16(); int n = r.U16(); return n == 0xFFFF ? null : r.Take(n); }
                case 0x24: { r.B(); int n = r.B(); return n == 0 ? null : new Guid(r.Take(n)).ToString(); }
                default: throw new NotSupportedException($"parameter type 0x{type:X2} is not supported by the stand-in");
            }
        }

        // ---------- T-SQL text ----------
        static List<Token> Lex(string s)
        {
            var ts = new List<Token>();
            for (int i = 0; i < s.Length;)
            {
                char c = s[i], d = i + 1 < s.Length ? s[i + 1] : '\0';
                if (char.IsWhiteSpace(c)) { i++; continue; }
                if (c == '-' && d == '-') { while (i < s.Length && s[i] != '\n') i++; continue; }
                if (c == '/' && d == '*') { int e = s.IndexOf("*/", i + 2); i = e < 0 ? s.Length : e + 2; continue; }
                if ((c == 'N' || c == 'n') && d == '\'') { i++; c = '\''; }
                if (c == '\'' || c == '[' || c == '"')
                {
                    char close = c == '[' ? ']' : c; var sb = new StringBuilder(); i++;
                    while (true)
                    {
                        if (i >= s.Length) throw new SqlErr(105, "Unclosed quotation mark after the character string '" + sb + "'.");
                        if (s[i] == close) { if (i + 1 < s.Length && s[i + 1] == close) { sb.Append(close); i += 2; continue; } i++; break; }
                        sb.Append(s[i++]);
                    }
                    ts.Add(new Token(c == '\'' ? TokenKind.Str : TokenKind.QId, sb.ToString()));
                    continue;
                }
                int j = i + 1;
                if (char.IsLetter(c) || c == '_' || c == '#' || c == '@')
                {
                    while (j < s.Length && (char.IsLetterOrDigit(s[j]) || "_#$@".IndexOf(s[j]) >= 0)) j++;
                    ts.Add(new Token(c != '@' ? TokenKind.Id : d == '@' ? TokenKind.Var : TokenKind.Param, s.Substring(i, j - i)));
                }
                else if (char.IsDigit(c) || c == '.' && char.IsDigit(d))
                {
                    while (j < s.Length && (char.IsDigit(s[j]) || s[j] == '.')) j++;
                    ts.Add(new Token(TokenKind.Num, s.Substring(i, j - i)));
                }
                else
                {
                    var two = s.Substring(i, Math.Min(2, s.Length - i));
                    if (new[] { "<=", ">=", "<>", "!=", "||" }.Contains(two)) j = i + 2;
                    ts.Add(new Token(TokenKind.Op, s.Substring(i, j - i)));
                }
                i = j;
            }
            return ts;
        }

        static readonly string[] StartKw = { "SELECT", "INSERT", "UPDATE", "DELETE", "SET", "USE", "CREATE", "DROP", "ALTER", "EXEC", "EXECUTE", "BACKUP", "BEGIN", "COMMIT", "ROLLBACK" };

        static List<List<Token>> Split(List<Token> ts)
        {
            var all = new List<List<Token>>(); var cur = new List<Token>(); int depth = 0;
            foreach (var t in ts)
            {
                if (t.Is("(")) depth++;
                if (t.Is(")")) depth--;
                if (depth == 0 && t.Is(";")) { if (cur.Count > 0) all.Add(cur); cur = new(); continue; }
                if (depth == 0 && cur.Count > 0 && t.K == TokenKind.Id && StartKw.Any(k => t.Is(k)))
                {
                    var first = cur[0]; var prev = cur[^1];
                    bool keep = t.Is("SELECT") && (prev.Is("UNION") || prev.Is("ALL") || first.Is("INSERT"))
                        || (t.Is("SET") || t.Is("ROLLBACK")) && (first.Is("UPDATE") || first.Is("ALTER"));
                    if (!keep) { all.Add(cur); cur = new(); }
                }
                cur.Add(t);
            }
            if (cur.Count > 0) all.Add(cur);
            return all;
        }

        static string Emit(IEnumerable<Token> ts) => string.Join(" ", ts.Select(t => t.K switch
        {
            TokenKind.QId => "\"" + t.S.Replace("\"", "\"\"") + "\"",
            TokenKind.Str => "'" + t.S.Replace("'", "''") + "'",
            TokenKind.Param => t.S.ToLowerInvariant(),
            _ => t.S
        }));

        string Translate(List<Token> ts)
        {
            ts = new List<Token>(ts);
            // DELETE t FROM t JOIN ... WHERE ...  ->  DELETE FROM t WHERE rowid IN (SELECT t.rowid FROM ...)
            if (ts[0].Is("DELETE") && ts.Count > 3 && !ts[1].Is("FROM"))
            {
                int f = ts.FindIndex(2, x => x.Is("FROM"));
                if (f > 0)
                {
                    var target = ts[1]; var table = target;
                    for (int j = f + 1; j + 1 < ts.Count; j++)
                        if (ts[j].Name && ts[j + 1].Name && ts[j + 1].S.Equals(target.S, IC) && (ts[j - 1].Is("FROM") || ts[j - 1].Is("JOIN") || ts[j - 1].Is("("))) table = ts[j];
                    var n = Lex("DELETE FROM"); n.Add(table); n.AddRange(Lex("WHERE rowid IN ( SELECT")); n.Add(target); n.AddRange(Lex(". rowid"));
                    n.AddRange(ts.Skip(f)); n.Add(new Token(TokenKind.Op, ")"));
                    ts = n;
                }
            }
            var ct = ColTypes(); var o = new List<Token>(); string limit = null;
            bool Typed(int j, string re)
            {
                if (j < 0 || j >= ts.Count) return false;
                if (ts[j].K == TokenKind.Str) return re == "char|text";
                if (j + 2 < ts.Count && ts[j + 1].Is(".")) j += 2;
                return ts[j].Name && ct.TryGetValue(ts[j].S, out var ty) && Regex.IsMatch(ty, re);
            }
            bool Cmp(int j) => j >= 0 && j < ts.Count && ts[j].K == TokenKind.Op && new[] { "=", "<", ">", "<=", ">=", "<>", "!=" }.Contains(ts[j].S);
            for (int i = 0; i < ts.Count; i++)
            {
                var t = ts[i];
                // TOP is recognised only when a number follows it directly, and it becomes a LIMIT
                // at the end of the whole statement. TOP (n) and TOP n PERCENT pass through
                // unchanged.
                if (t.Is("TOP") && i + 1 < ts.Count && ts[i + 1].K == TokenKind.Num) { limit = ts[++i].S; continue; }
                if (t.Is("ISNULL")) { o.Add(new Token(TokenKind.Id, "ifnull")); continue; }
                // LEN becomes SQLite's length, which counts trailing spaces, while SQL Server's
                // LEN ignores them: 'ab  ' gives 4 here and 2 there.
                if (t.Is("LEN")) { o.Add(new Token(TokenKind.Id, "length")); continue; }
                // Any @@ variable other than @@IDENTITY, such as @@ROWCOUNT or @@VERSION, becomes
                // NULL here. @@IDENTITY is the rowid of this session's last INSERT into a table
                // with an INTEGER key.
                if (t.K == TokenKind.Var) { o.Add(new Token(TokenKind.Id, t.S.Equals("@@IDENTITY", IC) && lastIdentity != null ? lastIdentity.ToString() : "NULL")); continue; }
                if (t.Name && i + 2 < ts.Count && ts[i + 1].Is(".") && (ts[i + 2].Is(".") || t.Is("dbo") || i + 3 < ts.Count && ts[i + 3].Is(".") && ts[i + 2].Is("dbo")))
                {
                    while (i + 1 < ts.Count && (ts[i + 1].Is(".") || ts[i + 1].Is("dbo"))) i++;
                    continue;
                }
                if (t.Is("+") && (Typed(i - 1, "char|text") || Typed(i + 1, "char|text"))) { o.Add(new Token(TokenKind.Op, "||")); continue; }
                if (t.K == TokenKind.Str && (Cmp(i - 1) && Typed(i - 2, "date") || Cmp(i + 1) && Typed(i + 2, "date"))
                    && DateTime.TryParse(t.S.Trim(), Inv, DateTimeStyles.None, out var dt)) { o.Add(new Token(TokenKind.Str, Dt(dt))); continue; }
                o.Add(t);
            }
            return Emit(o) + (limit != null ? " LIMIT " + limit : "");
        }
    }
}
