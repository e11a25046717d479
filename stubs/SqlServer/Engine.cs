// A stand-in for SQL Server for this project's tests and runs: runs T-SQL batches and stored
// procedures on SQLite, one file per database (<data>/<name>.sqlite, made on first use).
//
// Dialect contract for the schema and the stored procedures (what this runner accepts):
//   CREATE DATABASE / DROP DATABASE / USE name; scripts split by GO lines.
//   CREATE TABLE with T-SQL types (int, bigint, smallint, tinyint, bit, float, real, decimal(p,s),
//     money, datetime, smalldatetime, date, [n]varchar(n|max), [n]char(n), [n]text, varbinary(n|max),
//     image), NULL / NOT NULL, DEFAULT (...), IDENTITY(1,1) (becomes the table's rowid key),
//     PRIMARY KEY / UNIQUE (CLUSTERED, WITH (...), ON [PRIMARY] are dropped); CREATE INDEX.
//   CREATE PROCEDURE [dbo.]NAME @A int, @B nvarchar(50) = NULL, @ID int OUTPUT AS [BEGIN] ... [END]
//     (stored in the table __procs of the database; ALTER PROCEDURE replaces, DROP PROCEDURE drops).
//   In bodies and batches: INSERT / UPDATE / DELETE / SELECT using @variables; SET @x = expr;
//     SELECT @x = expr [, @y = expr] FROM ...; SET @ID = SCOPE_IDENTITY() (or @@IDENTITY);
//     IF [NOT] EXISTS (SELECT ...) / IF expr  stmt  [ELSE stmt]; WHILE expr stmt; BEGIN ... END blocks;
//     RETURN [n]; DECLARE @v type [= expr]; EXEC name [@p =] value [OUTPUT], ...; SET NOCOUNT ON|OFF;
//     BEGIN TRAN / COMMIT / ROLLBACK; PRINT; RAISERROR('msg', severity, state).
//   Expressions: SQLite's plus GETDATE(), DATEADD / DATEDIFF / DATEPART(part, ...), ISNULL, LEN,
//     CONVERT / CAST (to datetime too), STDEV / STDEVP / VAR / VARP, YEAR / MONTH / DAY, NEWID(),
//     TOP n, "Alias = expr", dbo. and [brackets], 'yyyy-dd-MM HH:mm:ss' date literals (year-day-month),
//     OBJECT_ID('name'), sys.databases / sys.objects / sys.tables / sys.procedures / sysobjects /
//     INFORMATION_SCHEMA.TABLES / COLUMNS / ROUTINES, sys.database_files (size in 8 KB pages).
//   Datetimes are stored as text 'yyyy-MM-dd HH:mm:ss.fff', so comparisons and ORDER BY work.
//   Not supported: cursors, TRY/CATCH, table variables, temp tables (#t), triggers, functions.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using System.Threading;
using Microsoft.Data.Sqlite;

namespace SqlServerStandIn
{
    class St
    {
        public string Kind; public List<Tok> T = new List<Tok>(); public List<St> Body; public St Then, Else; public string Text;
    }

    class Scope
    {
        public Dictionary<string, object> Vars = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);
        public Dictionary<string, string> Types = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
        public bool InProc, NoCount; public int Ret;
    }

    class Engine
    {
        static readonly HashSet<string> Starters = new HashSet<string> { "SELECT", "INSERT", "UPDATE", "DELETE", "SET", "IF", "ELSE", "BEGIN", "END", "RETURN", "DECLARE", "EXEC", "EXECUTE", "PRINT", "CREATE", "DROP", "ALTER", "USE", "TRUNCATE", "COMMIT", "ROLLBACK", "WHILE", "BREAK", "CONTINUE", "RAISERROR", "GRANT", "SAVE" };
        static readonly object FileLock = new object();
        static long nextTran;
        readonly string dir;
        SqliteConnection conn;
        string loginDb; bool noCount; int tranCount; long tranId;
        public string Database;

        public Engine(string dataDir) { dir = dataDir; }

        public static SqlError Map(Exception e)
        {
            var m = e.Message;
            if (m.Contains("no such table")) return new SqlError(208, "Invalid object name: " + m);
            if (m.Contains("UNIQUE constraint") || m.Contains("PRIMARY KEY")) return new SqlError(2627, "Violation of PRIMARY KEY / UNIQUE constraint: " + m);
            if (m.Contains("no such column")) return new SqlError(207, "Invalid column name: " + m);
            return new SqlError(50000, m);
        }

        // ---- databases and the session ----
        string FileOf(string name, bool create)
        {
            lock (FileLock)
            {
                var f = Directory.GetFiles(dir, "*.sqlite").FirstOrDefault(x => Path.GetFileNameWithoutExtension(x).Equals(name, StringComparison.OrdinalIgnoreCase));
                if (f == null && create) { f = Path.Combine(dir, name + ".sqlite"); Open(f).Dispose(); }
                return f;
            }
        }

        static SqliteConnection Open(string file)
        {
            var c = new SqliteConnection("Data Source=" + file + ";Pooling=False;Default Timeout=60");
            c.Open();
            Functions.Register(c);
            Run(c, "PRAGMA journal_mode=WAL; CREATE TABLE IF NOT EXISTS __procs(name TEXT PRIMARY KEY COLLATE NOCASE, definition TEXT);");
            return c;
        }

        static void Run(SqliteConnection c, string sql) { using (var cmd = c.CreateCommand()) { cmd.CommandText = sql; cmd.ExecuteNonQuery(); } }

        void Use(string name)
        {
            if (!Regex.IsMatch(name, @"^[\w$#-]+$")) throw new SqlError(911, "Database '" + name + "' does not exist.");
            // A name that matches no file makes a new database file here, where SQL Server refuses
            // USE of a missing database with error 911.
            var f = FileOf(name, true);
            if (tranCount > 0) throw new SqlError(50000, "USE is not allowed inside a transaction here.");
            conn?.Dispose();
            conn = Open(f);
            Database = Path.GetFileNameWithoutExtension(f);
            Run(conn, @"CREATE TEMP VIEW sys_objects AS SELECT name, rowid AS object_id, 'U' AS type, 'USER_TABLE' AS type_desc FROM sqlite_master WHERE type='table' AND name NOT LIKE 'sqlite%' AND name <> '__procs'
 UNION ALL SELECT name, 1000000 + rowid, 'P', 'SQL_STORED_PROCEDURE' FROM __procs UNION ALL SELECT name, 2000000 + rowid, 'V', 'VIEW' FROM sqlite_master WHERE type='view';
CREATE TEMP VIEW sys_tables AS SELECT name, object_id FROM sys_objects WHERE type='U';
CREATE TEMP VIEW sys_procedures AS SELECT name, object_id FROM sys_objects WHERE type='P';
CREATE TEMP VIEW sysobjects AS SELECT name, object_id AS id, type AS xtype, type FROM sys_objects;
CREATE TEMP VIEW INFORMATION_SCHEMA_TABLES AS SELECT '" + Database + @"' AS TABLE_CATALOG, 'dbo' AS TABLE_SCHEMA, name AS TABLE_NAME, 'BASE TABLE' AS TABLE_TYPE FROM sys_objects WHERE type='U';
CREATE TEMP VIEW INFORMATION_SCHEMA_COLUMNS AS SELECT 'dbo' AS TABLE_SCHEMA, m.name AS TABLE_NAME, p.name AS COLUMN_NAME, p.cid + 1 AS ORDINAL_POSITION, p.type AS DATA_TYPE FROM sqlite_master m, pragma_table_info(m.name) p WHERE m.type='table' AND m.name <> '__procs';
CREATE TEMP VIEW INFORMATION_SCHEMA_ROUTINES AS SELECT name AS ROUTINE_NAME, 'PROCEDURE' AS ROUTINE_TYPE FROM __procs;
CREATE TEMP TABLE sys_databases(name TEXT, database_id INTEGER, create_date TEXT, state INTEGER);
CREATE TEMP VIEW sysdatabases AS SELECT name, database_id AS dbid, create_date AS crdate FROM sys_databases;
CREATE TEMP TABLE sys_database_files(file_id INTEGER, name TEXT, physical_name TEXT, type INTEGER, size INTEGER);");
        }

        void RefreshCatalog()
        {
            var files = Directory.GetFiles(dir, "*.sqlite").OrderBy(x => x, StringComparer.OrdinalIgnoreCase).ToList();
            Run(conn, "DELETE FROM sys_databases; DELETE FROM sys_database_files;");
            // database_id follows the sorted order of the file names, so ids shift when a database
            // is created or dropped, unlike the fixed ids of SQL Server.
            for (int i = 0; i < files.Count; i++)
                Exec("INSERT INTO sys_databases VALUES (@n, @i, @d, 0)", new Scope { Vars = { ["@n"] = Path.GetFileNameWithoutExtension(files[i]), ["@i"] = i + 1, ["@d"] = Dates.Text(File.GetCreationTime(files[i])) } }, null);
            var me = Path.Combine(dir, Database + ".sqlite");
            long size = new FileInfo(me).Length + (File.Exists(me + "-wal") ? new FileInfo(me + "-wal").Length : 0);
            Exec("INSERT INTO sys_database_files VALUES (1, @n, @p, 0, @s)", new Scope { Vars = { ["@n"] = Database, ["@p"] = me, ["@s"] = (size + 8191) / 8192 } }, null);
        }

        public void Login(string db) { loginDb = db; Use(db); }
        public void Reset()
        {
            if (tranCount > 0) { Run(conn, "ROLLBACK"); tranCount = 0; }
            noCount = false;
            if (!Database.Equals(loginDb, StringComparison.OrdinalIgnoreCase)) Use(loginDb);
        }
        public void Close() { try { if (tranCount > 0) Run(conn, "ROLLBACK"); } catch { } conn?.Dispose(); }

        public void BeginTran(TdsOut o)
        {
            // BEGIN IMMEDIATE takes the write lock of the whole database file at once. Other
            // sessions' writes to that database then wait, up to the 60 second timeout set in
            // Open, until commit or rollback, where SQL Server locks only rows or pages.
            if (tranCount++ == 0) { Run(conn, "BEGIN IMMEDIATE"); tranId = Interlocked.Increment(ref nextTran); }
            o?.EnvBytes(8, BitConverter.GetBytes(tranId), new byte[0]);
        }
        public void CommitTran(TdsOut o)
        {
            if (tranCount == 0) throw new SqlError(3902, "The COMMIT TRANSACTION request has no corresponding BEGIN TRANSACTION.");
            if (--tranCount == 0) { Run(conn, "COMMIT"); o?.EnvBytes(9, new byte[0], BitConverter.GetBytes(tranId)); }
        }
        public void RollbackTran(TdsOut o)
        {
            if (tranCount == 0) throw new SqlError(3903, "The ROLLBACK TRANSACTION request has no corresponding BEGIN TRANSACTION.");
            tranCount = 0; Run(conn, "ROLLBACK"); o?.EnvBytes(10, new byte[0], BitConverter.GetBytes(tranId));
        }

        // ---- entry points ----
        public void RunBatch(string text, TdsOut o)
        {
            // GO is split out here on the server side; SQL Server itself does not accept GO, which
            // only client tools such as sqlcmd treat as a batch separator.
            foreach (var part in Regex.Split(text, @"^\s*GO\s*(?:--.*)?$", RegexOptions.Multiline | RegexOptions.IgnoreCase))
            {
                var sc = new Scope { NoCount = noCount };
                foreach (var s in Parse(part)) if (ExecSt(s, sc, o) != 0) break;
                noCount = sc.NoCount;
            }
            o.Done(0xFD, 0, 0, 0);
        }

        public void RunRpc(string name, List<RpcParam> ps, TdsOut o)
        {
            var sc = new Scope { InProc = true, NoCount = noCount };
            var outs = new List<(int, RpcParam)>();
            for (int i = 0; i < ps.Count; i++) if (ps[i].Output) outs.Add((i, ps[i]));
            var procName = Regex.Replace(name, @"[\[\]]", ""); procName = procName.Substring(procName.LastIndexOf('.') + 1);
            if (procName.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase))
            {
                foreach (var p in ps.Skip(2)) sc.Vars[p.Name] = ToDb(p.Value);
                foreach (var s in Parse(Convert.ToString(ps[0].Value))) if (ExecSt(s, sc, o) != 0) break;
            }
            else
            {
                var args = ps.Select(p => (p.Name, ToDb(p.Value))).ToList();
                var res = CallProc(procName, args, o);
                foreach (var (i, p) in outs) sc.Vars[p.Name] = res.TryGetValue(p.Name, out var v) ? v : null;
                sc.Ret = res.TryGetValue("", out var r) ? Convert.ToInt32(r) : 0;
            }
            o.ReturnStatus(sc.Ret);
            foreach (var (i, p) in outs) o.ReturnValue(i, p.Name, p.Type, FromDb(sc.Vars.TryGetValue(p.Name, out var v) ? v : null, p.Type));
            o.Done(0xFE, 0, 0, 0);
        }

        static object FromDb(object v, Col c)
        {
            if (v == null || v == DBNull.Value) return null;
            if (c.Type == 0x24) return v.ToString();
            return v;
        }

        // Values as SQLite keeps them: integers, doubles, text (datetimes as canonical text), blobs.
        public static object ToDb(object v)
        {
            switch (v)
            {
                case null: return null;
                case DBNull _: return null;
                case bool b: return b ? 1L : 0L;
                case DateTime d: return Dates.Text(d);
                // decimal and money values become doubles, so digits beyond a double's precision
                // are lost, unlike SQL Server's exact decimal.
                case decimal m: return (double)m;
                case float f: return (double)f;
                case Guid g: return g.ToString().ToUpperInvariant();
                case byte _: case short _: case int _: return Convert.ToInt64(v);
                default: return v;
            }
        }

        static object Coerce(object v, string type)
        {
            if (v == null || type == null) return v;
            var t = type.ToLowerInvariant();
            if (t.Contains("date") || t.Contains("time")) return v is string s ? Dates.FromText(s) ?? s : v;
            if (t.Contains("int") || t == "bit") return v is string || v is double ? (object)Tds.ToLong(v) : v;
            if (t.Contains("float") || t.Contains("real") || t.Contains("dec") || t.Contains("num") || t.Contains("money")) return v is string s2 ? double.Parse(s2, CultureInfo.InvariantCulture) : v is long l ? (double)l : v;
            if (t.Contains("char") || t.Contains("text")) return v is byte[] ? v : Tds.ToText(v);
            return v;
        }

        // ---- parsing statements ----
        List<St> Parse(string text)
        {
            var t = TSql.Lex(text); int p = 0; var r = new List<St>();
            while (p < t.Count) { if (t[p].Is(";")) { p++; continue; } r.Add(ParseSt(t, ref p, text)); }
            return r;
        }

        St ParseSt(List<Tok> t, ref int p, string text)
        {
            var w = t[p].U; var s = new St();
            if (w == "BEGIN" && p + 1 < t.Count && (t[p + 1].Is("TRAN") || t[p + 1].Is("TRANSACTION")))
            { s.Kind = "begintran"; p += 2; SkipName(t, ref p); return s; }
            if ((w == "COMMIT" || w == "ROLLBACK") && p + 1 <= t.Count)
            {
                s.Kind = w.ToLowerInvariant(); p++;
                if (p < t.Count && (t[p].Is("TRAN") || t[p].Is("TRANSACTION") || t[p].Is("WORK"))) p++;
                // A savepoint name after ROLLBACK TRAN is skipped, so the rollback always undoes
                // the whole transaction, where SQL Server rolls back only to that savepoint.
                SkipName(t, ref p); return s;
            }
            if (w == "BEGIN")
            {
                s.Kind = "block"; s.Body = new List<St>(); p++;
                while (p < t.Count && !t[p].Is("END")) { if (t[p].Is(";")) { p++; continue; } s.Body.Add(ParseSt(t, ref p, text)); }
                p++; return s;
            }
            if (w == "IF" || w == "WHILE")
            {
                s.Kind = w.ToLowerInvariant(); p++;
                int d = 0;
                while (p < t.Count && !(d == 0 && Starters.Contains(t[p].U) && !t[p].Is("SELECT") || d == 0 && t[p].Is("SELECT") && !t[p - 1].Is("(")))
                { if (t[p].Is("(")) d++; else if (t[p].Is(")")) d--; s.T.Add(t[p++]); }
                s.Then = ParseSt(t, ref p, text);
                while (p < t.Count && t[p].Is(";")) p++;
                if (w == "IF" && p < t.Count && t[p].Is("ELSE")) { p++; s.Else = ParseSt(t, ref p, text); }
                return s;
            }
            if ((w == "CREATE" || w == "ALTER") && p + 1 < t.Count && (t[p + 1].Is("PROCEDURE") || t[p + 1].Is("PROC")))
            { s.Kind = "createproc"; s.Text = text.Substring(t[p].Pos); s.T = t.GetRange(p, t.Count - p); p = t.Count; return s; }
            int e = End(t, p);
            s.T = t.GetRange(p, e - p); p = e;
            if (p < t.Count && t[p].Is(";")) p++;
            s.Kind = w == "" ? "sql" : w.ToLowerInvariant();
            return s;
        }

        static void SkipName(List<Tok> t, ref int p)
        {
            if (p < t.Count && (t[p].K == 'q' || t[p].K == 'v' || t[p].K == 'w' && !Starters.Contains(t[p].U))) p++;
        }

        static int End(List<Tok> t, int p)
        {
            string first = t[p].U; int d = 0, cases = 0; bool setSeen = false, values = false, selectSeen = false;
            bool whole = (first == "CREATE" || first == "ALTER") && p + 1 < t.Count && (t[p + 1].Is("VIEW") || t[p + 1].Is("FUNCTION") || t[p + 1].Is("TRIGGER"));
            for (int j = p + 1; j < t.Count; j++)
            {
                var k = t[j];
                if (k.Is("(")) { d++; continue; }
                if (k.Is(")")) { if (--d < 0) return j; continue; }
                if (d > 0 || whole) continue;
                if (k.Is(";")) return j;
                var u = k.U; if (u == "") continue;
                if (u == "CASE") { cases++; continue; }
                if (u == "END") { if (cases > 0) { cases--; continue; } return j; }
                if (u == "VALUES") values = true;
                if (!Starters.Contains(u) || cases > 0) continue;
                var prev = t[j - 1].U;
                if (u == "SELECT" && (first == "INSERT" && !values && !selectSeen || prev == "UNION" || prev == "ALL" || prev == "EXCEPT" || prev == "INTERSECT" || prev == "AS")) { selectSeen = true; continue; }
                if (u == "SET" && first == "UPDATE" && !setSeen) { setSeen = true; continue; }
                if ((u == "EXEC" || u == "EXECUTE") && first == "INSERT" && !values) continue;
                if (u == "IF" && (prev == "TABLE" || prev == "VIEW" || prev == "PROCEDURE" || prev == "PROC" || prev == "INDEX" || prev == "DATABASE")) continue;
                if ((u == "DELETE" || u == "UPDATE") && prev == "ON") continue;
                return j;
            }
            return t.Count;
        }

        // ---- running statements: 0 go on, 1 RETURN, 2 BREAK ----
        int ExecSt(St s, Scope sc, TdsOut o)
        {
            switch (s.Kind)
            {
                case "block":
                    foreach (var x in s.Body) { int f = ExecSt(x, sc, o); if (f != 0) return f; }
                    return 0;
                case "if":
                    if (Truth(s.T, sc)) return ExecSt(s.Then, sc, o);
                    return s.Else != null ? ExecSt(s.Else, sc, o) : 0;
                case "while":
                    // The loop stops silently after 1,000,000 rounds, a limit SQL Server does not
                    // have.
                    for (int n = 0; n < 1000000 && Truth(s.T, sc); n++) { int f = ExecSt(s.Then, sc, o); if (f == 1) return 1; if (f == 2) break; }
                    return 0;
                case "break": return 2;
                // CONTINUE only returns 0, so the rest of the enclosing BEGIN ... END block still
                // runs before the next round, unlike SQL Server, where CONTINUE skips it.
                case "continue": return 0;
                case "return":
                    if (s.T.Count > 1) sc.Ret = Convert.ToInt32(Eval(s.T.Skip(1).ToList(), sc) ?? 0);
                    return 1;
                case "declare":
                    foreach (var part in TSql.Split(s.T, 1, s.T.Count))
                    {
                        int eq = part.FindIndex(x => x.Is("="));
                        var type = TSql.Render(part.GetRange(1, (eq < 0 ? part.Count : eq) - 1)).Replace(" ", "");
                        if (type.StartsWith("AS", StringComparison.OrdinalIgnoreCase)) type = type.Substring(2);
                        sc.Types[part[0].T] = type;
                        sc.Vars[part[0].T] = eq < 0 ? null : Coerce(Eval(part.Skip(eq + 1).ToList(), sc), type);
                    }
                    return 0;
                case "set":
                    if (s.T.Count > 2 && s.T[1].K == 'v')
                    {
                        var v = s.T[1].T; var expr = s.T.Skip(3).ToList();
                        if (s.T[2].Is("+=") || s.T[2].Is("-=")) { expr.Insert(0, new Tok('o', s.T[2].T.Substring(0, 1))); expr.Insert(0, s.T[1]); }
                        // An undeclared @variable is simply created here, where SQL Server fails
                        // with error 137; here only reads of unknown names raise 137, in Exec.
                        sc.Vars[v] = Coerce(Eval(expr, sc), sc.Types.TryGetValue(v, out var ty) ? ty : null);
                    }
                    else if (s.T.Count > 2 && s.T[1].Is("NOCOUNT")) sc.NoCount = s.T[2].Is("ON");
                    return 0;
                // PRINT sends no message, unlike SQL Server's informational message; GRANT and
                // SAVE TRAN are accepted and do nothing.
                case "print": case "grant": case "save": return 0;
                case "raiserror":
                    {
                        var a = TSql.Split(s.T, 2, s.T.Count - 1);
                        var msg = Convert.ToString(Eval(a[0], sc)); var sev = a.Count > 1 ? Convert.ToInt32(Eval(a[1], sc)) : 16;
                        // Severity above 10 fails with number 50000 and the message as written,
                        // without substituting format arguments. Lower severities are dropped,
                        // where SQL Server sends them as informational messages.
                        if (sev > 10) throw new SqlError(50000, msg);
                        return 0;
                    }
                case "begintran": BeginTran(o); return 0;
                case "commit": CommitTran(o); return 0;
                case "rollback": RollbackTran(o); return 0;
                case "use":
                    Use(s.T[1].T); o.Env(1, Database, ""); return 0;
                case "createproc": return CreateProc(s);
                case "exec": case "execute": return ExecCall(s.T, sc, o);
                case "drop":
                    if (s.T.Count > 2 && (s.T[1].Is("PROCEDURE") || s.T[1].Is("PROC")))
                    {
                        int i = 2; if (s.T[i].Is("IF")) i += 2;
                        var n = TSql.Name(s.T, ref i);
                        // Dropping a procedure that does not exist deletes nothing and raises no
                        // error, even without IF EXISTS, unlike SQL Server.
                        Exec("DELETE FROM __procs WHERE name = @n", new Scope { Vars = { ["@n"] = n } }, null);
                        return 0;
                    }
                    if (s.T.Count > 2 && s.T[1].Is("DATABASE"))
                    {
                        int i = 2; if (s.T[i].Is("IF")) i += 2;
                        var f = FileOf(TSql.Name(s.T, ref i), false);
                        // Only three SQLite messages map to SQL Server error numbers (208, 2627,
                        // 207). Any other failure comes out as 50000, the number SQL Server uses
                        // for RAISERROR messages. A duplicate in a unique index also gives 2627
                        // here, where SQL Server gives 2601.
                        if (f == null) { if (i == 3) throw new SqlError(3701, "Cannot drop the database because it does not exist."); return 0; }
                        if (f.Equals(Path.Combine(dir, Database + ".sqlite"), StringComparison.OrdinalIgnoreCase)) throw new SqlError(3702, "Cannot drop database because it is currently in use.");
                        SqliteConnection.ClearAllPools();
                        foreach (var x in new[] { "", "-wal", "-shm" }) File.Delete(f + x);
                        return 0;
                    }
                    break;
                case "create":
                    if (s.T.Count > 2 && s.T[1].Is("DATABASE"))
                    {
                        int i = 2; var n = TSql.Name(s.T, ref i);
                        if (FileOf(n, false) != null) throw new SqlError(1801, "Database '" + n + "' already exists. Choose a different database name.");
                        FileOf(n, true); return 0;
                    }
                    s = new St { Kind = "sql", T = TSql.CleanCreate(s.T) };
                    break;
                case "alter":
                    // ALTER statements with CONSTRAINT or CHECK are accepted and ignored, so such
                    // constraints are never enforced here.
                    if (s.T.Any(x => x.Is("CONSTRAINT")) || s.T.Any(x => x.Is("CHECK"))) return 0;
                    break;
                case "select":
                    if (s.T.Count > 2 && s.T[1].K == 'v' && s.T[2].Is("=")) return SelectAssign(s.T, sc);
                    break;
                case "delete": case "insert":   // DELETE t / INSERT t: SQLite wants FROM / INTO
                    if (s.T.Count > 1 && !s.T[1].Is("FROM") && !s.T[1].Is("INTO")) s = new St { Kind = s.Kind, T = new List<Tok>(s.T) { [0] = new Tok('w', s.Kind == "delete" ? "DELETE FROM" : "INSERT INTO") } };
                    break;
                case "truncate":
                    s = new St { Kind = "delete", T = new List<Tok> { new Tok('w', "DELETE FROM") }.Concat(s.T.Skip(2)).ToList() };
                    break;
            }
            Query(TSql.Translate(s.T), sc, o, s.Kind == "insert" || s.Kind == "update" || s.Kind == "delete");
            return 0;
        }

        bool Truth(List<Tok> cond, Scope sc)
        {
            var t = new List<Tok>(); t.AddRange(TSql.Lex("CASE WHEN")); t.AddRange(cond); t.AddRange(TSql.Lex("THEN 1 ELSE 0 END"));
            return Convert.ToInt64(Eval(t, sc)) != 0;
        }

        object Eval(List<Tok> expr, Scope sc)
        {
            var t = new List<Tok> { new Tok('w', "SELECT") }; t.AddRange(expr);
            object r = null;
            Exec(TSql.Translate(t), sc, rd => { if (rd.FieldCount > 0 && rd.Read()) r = rd.GetValue(0); });
            return r == DBNull.Value ? null : r;
        }

        int SelectAssign(List<Tok> t, Scope sc)
        {
            int end = t.Count, d = 0;
            for (int j = 1; j < t.Count; j++) { if (t[j].Is("(")) d++; else if (t[j].Is(")")) d--; else if (d == 0 && t[j].Is("FROM")) { end = j; break; } }
            var items = TSql.Split(t, 1, end);
            var q = new List<Tok> { new Tok('w', "SELECT") };
            for (int x = 0; x < items.Count; x++) { if (x > 0) q.Add(new Tok('o', ",")); q.AddRange(items[x].Skip(2)); }
            q.AddRange(t.Skip(end));
            object[] last = null;
            Exec(TSql.Translate(q), sc, rd => { while (rd.Read()) { last = new object[rd.FieldCount]; rd.GetValues(last); } });
            if (last != null)
                for (int x = 0; x < items.Count; x++)
                {
                    var v = items[x][0].T;
                    sc.Vars[v] = Coerce(last[x] == DBNull.Value ? null : last[x], sc.Types.TryGetValue(v, out var ty) ? ty : null);
                }
            sc.Vars["@__rowcount"] = last == null ? 0L : 1L;
            return 0;
        }

        int ExecCall(List<Tok> t, Scope sc, TdsOut o)
        {
            int i = 1; string retVar = null;
            if (t.Count > 2 && t[1].K == 'v' && t[2].Is("=")) { retVar = t[1].T; i = 3; }
            var name = TSql.Name(t, ref i);
            var args = new List<(string, object)>(); var outs = new List<(string, string)>();
            foreach (var a in i < t.Count ? TSql.Split(t, i, t.Count) : new List<List<Tok>>())
            {
                string pn = ""; var val = a;
                if (a.Count > 2 && a[0].K == 'v' && a[1].Is("=")) { pn = a[0].T; val = a.Skip(2).ToList(); }
                bool output = val.Count > 1 && (val[val.Count - 1].Is("OUTPUT") || val[val.Count - 1].Is("OUT"));
                if (output) { val = val.Take(val.Count - 1).ToList(); outs.Add((pn, val[0].T)); }
                if (val.Count == 1 && val[0].Is("DEFAULT")) continue;
                args.Add((pn, Eval(val, sc)));
            }
            // The parameter definition string, the second argument, is not read, so values keep
            // the types they were evaluated to. OUTPUT targets are also not copied back to the
            // caller on this path, unlike SQL Server.
            if (name.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase))
            {
                var inner = new Scope { InProc = true, NoCount = sc.NoCount };
                foreach (var (n, v) in args.Skip(2)) inner.Vars[n] = v;
                foreach (var s in Parse(Convert.ToString(args[0].Item2))) if (ExecSt(s, inner, o) != 0) break;
                return 0;
            }
            var res = CallProc(name, args, o);
            foreach (var (pn, target) in outs) if (res.TryGetValue(pn, out var v)) sc.Vars[target] = v;
            if (retVar != null) sc.Vars[retVar] = res.TryGetValue("", out var r) ? r : 0;
            return 0;
        }

        // ---- stored procedures ----
        int CreateProc(St s)
        {
            int i = 2;
            var name = TSql.Name(s.T, ref i);
            // CREATE PROCEDURE on a name already stored replaces it silently, where SQL Server
            // fails because the object exists.
            Exec("INSERT OR REPLACE INTO __procs(name, definition) VALUES (@n, @d)", new Scope { Vars = { ["@n"] = name, ["@d"] = s.Text } }, null);
            return 0;
        }

        // Runs a procedure; returns its OUTPUT parameters by name and its return value under "".
        Dictionary<string, object> CallProc(string name, List<(string Name, object Value)> args, TdsOut o)
        {
            string def = null;
            Exec("SELECT definition FROM __procs WHERE name = @n", new Scope { Vars = { ["@n"] = name } }, rd => { if (rd.Read()) def = rd.GetString(0); });
            if (def == null) throw new SqlError(2812, "Could not find stored procedure '" + name + "'.");
            var t = TSql.Lex(def);
            int i = 2; TSql.Name(t, ref i);
            if (i < t.Count && t[i].Is(";")) i += 2;
            int asAt = i, d = 0;
            for (; asAt < t.Count; asAt++) { if (t[asAt].Is("(")) d++; else if (t[asAt].Is(")")) d--; else if (d == 0 && t[asAt].Is("AS")) break; }
            int ps = i, pe = asAt;
            if (ps < pe && t[ps].Is("(") && t[pe - 1].Is(")")) { ps++; pe--; }
            int withAt = t.FindIndex(ps, pe - ps, x => x.Is("WITH")); if (withAt >= 0) pe = withAt;
            var sc = new Scope { InProc = true, NoCount = noCount };
            var outs = new List<string>(); int pos = 0;
            foreach (var p in ps < pe ? TSql.Split(t, ps, pe) : new List<List<Tok>>())
            {
                var pn = p[0].T; int eq = p.FindIndex(x => x.Is("="));
                bool output = p.Any(x => x.Is("OUTPUT") || x.Is("OUT"));
                int typeEnd = eq >= 0 ? eq : p.FindIndex(x => x.Is("OUTPUT") || x.Is("OUT") || x.Is("READONLY")); if (typeEnd < 0) typeEnd = p.Count;
                var type = TSql.Render(p.GetRange(1, typeEnd - 1)).Replace(" ", "");
                if (type.StartsWith("AS", StringComparison.OrdinalIgnoreCase)) type = type.Substring(2);
                sc.Types[pn] = type; if (output) outs.Add(pn);
                // Named arguments that match no parameter, and positional arguments beyond the
                // parameter list, are ignored here, where SQL Server raises an error.
                int ai = args.FindIndex(a => a.Name.Equals(pn, StringComparison.OrdinalIgnoreCase));
                if (ai < 0 && pos < args.Count && args[pos].Name == "") ai = pos;
                pos++;
                if (ai >= 0) sc.Vars[pn] = Coerce(args[ai].Value, type);
                else if (eq >= 0) sc.Vars[pn] = Coerce(Eval(p.Skip(eq + 1).Where(x => !x.Is("OUTPUT") && !x.Is("OUT") && !x.Is("READONLY")).ToList(), sc), type);
                else if (output) sc.Vars[pn] = null;
                else throw new SqlError(201, "Procedure or function '" + name + "' expects parameter '" + pn + "', which was not supplied.");
            }
            var body = def.Substring(t[asAt].Pos + 2);
            foreach (var st in Parse(body)) if (ExecSt(st, sc, o) != 0) break;
            var res = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase) { [""] = sc.Ret };
            foreach (var n in outs) res[n] = sc.Vars[n];
            return res;
        }

        // ---- SQLite ----
        void Exec(string sql, Scope sc, Action<SqliteDataReader> read)
        {
            if (sql.IndexOf("sys_database", StringComparison.OrdinalIgnoreCase) >= 0 || sql.IndexOf("sysdatabases", StringComparison.OrdinalIgnoreCase) >= 0)
                if (!sql.StartsWith("INSERT INTO sys_database")) RefreshCatalog();
            using (var cmd = conn.CreateCommand())
            {
                cmd.CommandText = sql;
                foreach (Match m in Regex.Matches(Regex.Replace(sql, "'(?:[^']|'')*'", ""), @"@[\w@#$]+"))
                {
                    var n = m.Value.ToLowerInvariant();
                    if (cmd.Parameters.Contains(n)) continue;
                    object v = n == "@__trancount" ? tranCount : sc.Vars.TryGetValue(n, out var x) ? x : n == "@__rowcount" ? 0L : throw new SqlError(137, "Must declare the scalar variable \"" + n + "\".");
                    v = ToDb(v);
                    // date-shaped text goes in, and compares, as a datetime: the way SQL Server converts it
                    if (v is string txt) v = Dates.FromText(txt) ?? txt;
                    cmd.Parameters.AddWithValue(n, v ?? DBNull.Value);
                }
                using (var rd = cmd.ExecuteReader())
                {
                    read?.Invoke(rd);
                    if (read == null) while (rd.Read()) { }
                }
            }
        }

        void Query(string sql, Scope sc, TdsOut o, bool dml)
        {
            long count = 0; bool rows = false;
            Exec(sql, sc, rd =>
            {
                if (rd.FieldCount == 0) { count = rd.RecordsAffected < 0 ? 0 : rd.RecordsAffected; return; }
                rows = true;
                var decl = new string[rd.FieldCount];
                for (int i = 0; i < decl.Length; i++) { try { decl[i] = rd.GetDataTypeName(i); } catch { decl[i] = ""; } }
                var data = new List<object[]>();
                while (rd.Read()) { var a = new object[rd.FieldCount]; rd.GetValues(a); data.Add(a); }
                var cols = new List<Col>();
                for (int i = 0; i < decl.Length; i++)
                {
                    var c = ColOf(decl[i], data, i); c.Name = rd.GetName(i);
                    // an expression without alias has no name in SQL Server
                    if (Regex.IsMatch(c.Name, @"^['\d]|[ (]") && !sql.Contains("AS \"" + c.Name + "\"")) c.Name = "";
                    cols.Add(c);
                }
                var part = new TdsOut();   // a value that fails to convert leaves the stream whole
                part.ColMeta(cols);
                foreach (var a in data) part.Row(cols, a);
                part.Ms.WriteTo(o.Ms);
                count = data.Count;
            });
            sc.Vars["@__rowcount"] = count;
            int status = (sc.NoCount || !rows && !dml ? 0 : 0x10) | 1;
            o.Done(sc.InProc ? 0xFF : 0xFD, status, rows ? 0xC1 : 0xC5, count);
        }

        static Col ColOf(string decl, List<object[]> data, int i)
        {
            var d = (decl ?? "").ToLowerInvariant(); int paren = d.IndexOf('(');
            var baseType = (paren < 0 ? d : d.Substring(0, paren)).Trim();
            var vals = data.Select(r => r[i]).Where(v => v != null && v != DBNull.Value).ToList();
            // Text columns get the same column type whether declared char, varchar, nchar,
            // nvarchar or text, with length 8000, or 0xFFFF once any value exceeds 4000
            // characters; the declared type and length are not kept.
            Col Str() => new Col { Type = 0xE7, Len = vals.Any(v => Tds.ToText(v).Length > 4000) ? 0xFFFF : 8000 };
            Col Bin() => new Col { Type = 0xA5, Len = vals.Any(v => v is byte[] b && b.Length > 8000 || !(v is byte[])) ? 0xFFFF : 8000 };
            Col Int() => new Col { Type = 0x26, Len = vals.All(v => !(v is long l) || l >= int.MinValue && l <= int.MaxValue) ? 4 : 8 };
            switch (baseType)
            {
                case "int": return Int();
                case "bigint": return new Col { Type = 0x26, Len = 8 };
                case "smallint": return new Col { Type = 0x26, Len = 2 };
                case "tinyint": return new Col { Type = 0x26, Len = 1 };
                case "bit": return new Col { Type = 0x68, Len = 1 };
                case "float": case "double": return new Col { Type = 0x6D, Len = 8 };
                case "real": if (decl == "REAL" && vals.Count == 0) break; return new Col { Type = 0x6D, Len = decl == "REAL" ? 8 : 4 };
                // datetime, smalldatetime, date and datetime2 all get the same 8-byte column type,
                // so a date column reaches the client like a datetime, unlike SQL Server.
                case "datetime": case "smalldatetime": case "date": case "datetime2": return new Col { Type = 0x6F, Len = 8 };
                case "decimal": case "numeric": case "money": case "smallmoney":
                    {
                        byte scale = baseType.Contains("money") ? (byte)4 : (byte)0;
                        var m = Regex.Match(d, @",\s*(\d+)"); if (m.Success) scale = byte.Parse(m.Groups[1].Value);
                        // Every decimal, numeric, money and smallmoney column reports precision 38
                        // whatever was declared, with the declared scale or 4 for money, where SQL
                        // Server keeps the declared precision and sends money as its own type.
                        return new Col { Type = 0x6A, Len = 17, Prec = 38, Scale = scale };
                    }
                case "varbinary": case "binary": case "image": case "timestamp": case "rowversion": if (decl != "BLOB") return Bin(); break;
            }
            if (decl == "INTEGER" || decl == "REAL" || decl == "TEXT" || decl == "BLOB" || decl == "")
            {
                if (vals.Count == 0) return decl == "TEXT" ? Str() : decl == "REAL" ? new Col { Type = 0x6D, Len = 8 } : Int();
                if (vals.All(v => v is long)) return Int();
                if (vals.All(v => v is long || v is double)) return new Col { Type = 0x6D, Len = 8 };
                if (vals.All(v => v is string s && Dates.IsCanon.IsMatch(s))) return new Col { Type = 0x6F, Len = 8 };
                if (vals.All(v => v is byte[])) return Bin();
                if (decl == "INTEGER") return Int();
            }
            return Str();
        }
    }
}
