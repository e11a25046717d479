// A stand-in for SQL Server for this project's tests and runs: reads T-SQL into tokens and turns a
// statement into SQLite's dialect (names, TOP, Alias=expr, date literals, T-SQL functions, CREATE TABLE).
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;

namespace SqlServerStandIn
{
    // K: w word, q quoted name, s string, n number, v variable, o operator, x hex blob
    class Tok
    {
        public char K; public string T; public int Pos;
        public Tok(char k, string t, int pos = -1) { K = k; T = t; Pos = pos; }
        public bool Is(string s) => (K == 'o' || K == 'w') && string.Equals(T, s, StringComparison.OrdinalIgnoreCase);
        public bool IsName => K == 'w' || K == 'q';
        public string U => K == 'w' ? T.ToUpperInvariant() : "";
        public override string ToString() => K == 's' ? "'" + T.Replace("'", "''") + "'" : K == 'q' ? "\"" + T.Replace("\"", "\"\"") + "\"" : K == 'x' ? "X'" + T + "'" : T;
    }

    static class Dates
    {
        public const string Canon = "yyyy-MM-dd HH:mm:ss.fff";
        static readonly Regex Dashed = new Regex(@"^(\d{4})-(\d{1,2})-(\d{1,2})(?:[ T](\d{1,2}):(\d{1,2})(?::(\d{1,2})(?:[.,](\d{1,7}))?)?)?$");
        public static readonly Regex IsCanon = new Regex(@"^\d{4}-\d{2}-\d{2} \d{2}:\d{2}:\d{2}\.\d{3}$");

        // ydm: a 'yyyy-xx-xx' text is year-day-month (how the program writes dates, read as SQL Server reads them).
        public static DateTime? Parse(string s, bool ydm)
        {
            s = s.Trim();
            var m = Dashed.Match(s);
            if (!m.Success) return null;
            int y = int.Parse(m.Groups[1].Value), a = int.Parse(m.Groups[2].Value), b = int.Parse(m.Groups[3].Value);
            int mo = a, d = b;
            if (ydm) { mo = b; d = a; }
            // A month above 12 swaps with the day, so '2024-13-05' read with ydm false gives 13
            // May, where SQL Server raises an out-of-range error.
            if (mo > 12) { var t = mo; mo = d; d = t; }
            if (mo < 1 || mo > 12 || d < 1 || d > DateTime.DaysInMonth(y, mo)) return null;
            var r = new DateTime(y, mo, d);
            if (m.Groups[4].Success) r = r.AddHours(int.Parse(m.Groups[4].Value)).AddMinutes(int.Parse(m.Groups[5].Value));
            if (m.Groups[6].Success) r = r.AddSeconds(int.Parse(m.Groups[6].Value));
            if (m.Groups[7].Success) r = r.AddMilliseconds(double.Parse("0." + m.Groups[7].Value, CultureInfo.InvariantCulture) * 1000);
            return r;
        }
        public static string Text(DateTime d) => d.ToString(Canon, CultureInfo.InvariantCulture);
        // A date-shaped text as stored (canonical text stays as it is), else null.
        public static string FromText(string s) => IsCanon.IsMatch(s) ? s : Parse(s, true) is DateTime d ? Text(d) : null;
    }

    static class TSql
    {
        static readonly HashSet<string> SelectEnd = new HashSet<string> { "FROM", "INTO", "WHERE", "GROUP", "ORDER", "UNION", "HAVING", "EXCEPT", "INTERSECT" };
        static readonly HashSet<string> Hints = new HashSet<string> { "NOLOCK", "ROWLOCK", "UPDLOCK", "HOLDLOCK", "READPAST", "TABLOCK", "TABLOCKX", "PAGLOCK", "READUNCOMMITTED", "READCOMMITTED", "SERIALIZABLE", "XLOCK" };

        public static List<Tok> Lex(string s)
        {
            var l = new List<Tok>(); int i = 0, n = s.Length;
            while (i < n)
            {
                char c = s[i], nx = i + 1 < n ? s[i + 1] : '\0'; int st = i;
                if (char.IsWhiteSpace(c)) { i++; continue; }
                if (c == '-' && nx == '-') { while (i < n && s[i] != '\n') i++; continue; }
                if (c == '/' && nx == '*') { int e = s.IndexOf("*/", i + 2); i = e < 0 ? n : e + 2; continue; }
                if ((c == 'N' || c == 'n') && nx == '\'') { i++; c = '\''; }
                if (c == '\'' || c == '[' || c == '"')
                {
                    char close = c == '[' ? ']' : c; var sb = new StringBuilder(); i++;
                    while (i < n) { if (s[i] == close) { if (i + 1 < n && s[i + 1] == close) { sb.Append(close); i += 2; continue; } i++; break; } sb.Append(s[i++]); }
                    l.Add(new Tok(c == '\'' ? 's' : 'q', sb.ToString(), st)); continue;
                }
                if (c == '0' && (nx == 'x' || nx == 'X')) { i += 2; int b = i; while (i < n && Uri.IsHexDigit(s[i])) i++; var h = s.Substring(b, i - b); l.Add(new Tok('x', h.Length % 2 == 1 ? "0" + h : h, st)); continue; }
                if (char.IsDigit(c) || (c == '.' && char.IsDigit(nx)))
                {
                    while (i < n && (char.IsDigit(s[i]) || s[i] == '.' || ((s[i] == 'e' || s[i] == 'E') && i + 1 < n && (char.IsDigit(s[i + 1]) || s[i + 1] == '-' || s[i + 1] == '+')) || ((s[i] == '-' || s[i] == '+') && (s[i - 1] == 'e' || s[i - 1] == 'E')))) i++;
                    l.Add(new Tok('n', s.Substring(st, i - st), st)); continue;
                }
                if (c == '@' || char.IsLetter(c) || c == '_' || c == '#')
                {
                    i++; while (i < n && (char.IsLetterOrDigit(s[i]) || s[i] == '_' || s[i] == '@' || s[i] == '#' || s[i] == '$')) i++;
                    var w = s.Substring(st, i - st);
                    l.Add(c == '@' ? new Tok('v', w.ToLowerInvariant(), st) : new Tok('w', w, st)); continue;
                }
                var two = s.Substring(i, Math.Min(2, n - i));
                if (two == "<=" || two == ">=" || two == "<>" || two == "!=" || two == "||" || two == "!<" || two == "!>" || two == "+=" || two == "-=")
                { l.Add(new Tok('o', two, st)); i += 2; continue; }
                l.Add(new Tok('o', c.ToString(), st)); i++;
            }
            return l;
        }

        public static string Render(IEnumerable<Tok> t) => string.Join(" ", t.Select(x => x.ToString()));

        static int Match(List<Tok> t, int open)
        {
            int d = 0;
            for (int j = open; j < t.Count; j++) { if (t[j].Is("(")) d++; else if (t[j].Is(")") && --d == 0) return j; }
            return t.Count - 1;
        }

        // Splits t[from, to) at commas of depth 0.
        public static List<List<Tok>> Split(List<Tok> t, int from, int to)
        {
            var r = new List<List<Tok>> { new List<Tok>() }; int d = 0;
            for (int j = from; j < to; j++)
            {
                if (t[j].Is("(")) d++; else if (t[j].Is(")")) d--;
                if (d == 0 && t[j].Is(",")) r.Add(new List<Tok>()); else r[r.Count - 1].Add(t[j]);
            }
            return r;
        }

        public static string Name(List<Tok> t, ref int i)
        {
            string last = t[i].T;
            while (i + 2 < t.Count && t[i + 1].Is(".") && t[i + 2].IsName) { i += 2; last = t[i].T; }
            while (i + 3 < t.Count && t[i + 1].Is(".") && t[i + 2].Is(".") && t[i + 3].IsName) { i += 3; last = t[i].T; }
            i++;
            return last;
        }

        public static string Translate(List<Tok> src)
        {
            var t = new List<Tok>(src);
            for (int i = 0; i < t.Count; i++)
            {
                var k = t[i];
                if (k.IsName && i + 2 < t.Count && t[i + 1].Is(".") && (t[i + 2].IsName || t[i + 2].Is(".")))
                {
                    var low = k.T.ToLowerInvariant();
                    if (t[i + 2].Is(".")) { t.RemoveRange(i, 3); i--; continue; }
                    if (low == "dbo") { t.RemoveRange(i, 2); if (i >= 2 && t[i - 1].Is(".") && t[i - 2].IsName) { t.RemoveRange(i - 2, 2); i -= 2; } i--; continue; }
                    if (low == "sys" || low == "information_schema")
                    {
                        t[i] = new Tok('q', (low == "sys" ? "sys_" : "INFORMATION_SCHEMA_") + t[i + 2].T.ToLowerInvariant()); t.RemoveRange(i + 1, 2);
                        if (i >= 2 && t[i - 1].Is(".") && t[i - 2].IsName) { t.RemoveRange(i - 2, 2); i -= 2; }
                        continue;
                    }
                }
                if (k.K == 's')
                {
                    // Every literal that parses as a date is rewritten, so SELECT '2024-01-02'
                    // yields '2024-02-01 00:00:00.000', and 'true' or 'false' becomes 1 or 0,
                    // where SQL Server returns the text as written.
                    var d = Dates.FromText(k.T);
                    if (d != null) t[i] = new Tok('s', d);
                    else if (k.T.Equals("true", StringComparison.OrdinalIgnoreCase)) t[i] = new Tok('n', "1");
                    else if (k.T.Equals("false", StringComparison.OrdinalIgnoreCase)) t[i] = new Tok('n', "0");
                    continue;
                }
                if (k.K == 'v' && k.T.StartsWith("@@"))
                {
                    switch (k.T)
                    {
                        case "@@identity": t[i] = new Tok('w', "last_insert_rowid()"); break;
                        case "@@rowcount": t[i] = new Tok('v', "@__rowcount"); break;
                        case "@@trancount": t[i] = new Tok('v', "@__trancount"); break;
                        // @@ERROR is always 0 here, unlike SQL Server, which gives the error
                        // number of the last statement.
                        case "@@error": t[i] = new Tok('n', "0"); break;
                        // Every other @@ name, @@SPID and @@SERVERNAME among them, yields this
                        // same text, unlike SQL Server.
                        default: t[i] = new Tok('s', "SQL Server stand-in (SQLite)"); break;
                    }
                    continue;
                }
                // Only a + next to a string literal becomes ||, so two text columns joined by +
                // stay an addition, which SQLite does numerically, where SQL Server concatenates
                // them.
                if (k.Is("+") && ((i > 0 && t[i - 1].K == 's') || (i + 1 < t.Count && t[i + 1].K == 's'))) { t[i] = new Tok('o', "||"); continue; }
                if (k.Is("WITH") && i + 2 < t.Count && t[i + 1].Is("(") && Hints.Contains(t[i + 2].U)) { t.RemoveRange(i, Match(t, i + 1) - i + 1); i--; continue; }
                if (k.K != 'w' || i + 1 >= t.Count || !t[i + 1].Is("(")) continue;
                switch (k.U)
                {
                    case "ISNULL": t[i] = new Tok('w', "ifnull"); break;
                    // SQLite's length counts trailing spaces, so LEN('ab ') gives 3 here but 2 in
                    // SQL Server.
                    case "LEN": t[i] = new Tok('w', "length"); break;
                    case "SCOPE_IDENTITY": t[i] = new Tok('w', "last_insert_rowid"); break;
                    case "DATEADD": case "DATEDIFF": case "DATEPART": case "DATENAME":
                        if (i + 2 < t.Count && t[i + 2].K == 'w') t[i + 2] = new Tok('s', t[i + 2].T.ToLowerInvariant());
                        break;
                    case "CONVERT":
                        {
                            int j = i + 2, d = 0; var ty = new List<Tok>();
                            for (; j < t.Count; j++) { if (t[j].Is("(")) d++; else if (t[j].Is(")")) d--; if (d == 0 && t[j].Is(",")) break; ty.Add(t[j]); }
                            t.RemoveRange(i + 2, j - i - 2); t.Insert(i + 2, new Tok('s', Render(ty).Replace(" ", "")));
                            t[i] = new Tok('w', "tsql_convert"); break;
                        }
                    case "CAST":
                        {
                            int close = Match(t, i + 1), d = 0, asAt = -1;
                            for (int j = i + 1; j < close; j++) { if (t[j].Is("(")) d++; else if (t[j].Is(")")) d--; if (d == 1 && t[j].Is("AS")) asAt = j; }
                            if (asAt > 0)
                            {
                                var ty = Render(t.GetRange(asAt + 1, close - asAt - 1)).Replace(" ", "");
                                t.RemoveRange(asAt, close - asAt); t.Insert(i + 2, new Tok('s', ty)); t.Insert(i + 3, new Tok('o', ","));
                                t[i] = new Tok('w', "tsql_convert");
                            }
                            break;
                        }
                    case "OBJECT_ID": case "DB_ID":
                        {
                            int close = Match(t, i + 1);
                            if (i + 2 < t.Count && t[i + 2].K == 's')
                            {
                                // Only the last part of the name is kept and any second argument
                                // is dropped, so the schema and OBJECT_ID's object-type filter are
                                // ignored, unlike SQL Server.
                                var nm = t[i + 2].T.Replace("[", "").Replace("]", ""); nm = nm.Substring(nm.LastIndexOf('.') + 1);
                                bool db = k.U == "DB_ID";
                                var q = Lex("(SELECT " + (db ? "database_id FROM sys_databases" : "object_id FROM sys_objects") + " WHERE lower(name) = lower(" + new Tok('s', nm) + "))");
                                t.RemoveRange(i, close - i + 1); t.InsertRange(i, q); i += q.Count - 1;
                            }
                            break;
                        }
                }
            }
            // SELECT lists: TOP n becomes LIMIT n, "Alias = expr" becomes "expr AS Alias"; innermost / last first
            for (int s = t.Count - 1; s >= 0; s--)
            {
                if (!t[s].Is("SELECT")) continue;
                int p = s + 1;
                if (p < t.Count && (t[p].Is("DISTINCT") || t[p].Is("ALL"))) p++;
                List<Tok> top = null;
                if (p < t.Count && t[p].Is("TOP"))
                {
                    int e = t[p + 1].Is("(") ? Match(t, p + 1) : p + 1;
                    top = t.GetRange(p + 1, e - p); t.RemoveRange(p, e - p + 1);
                    // PERCENT and WITH TIES are dropped, so TOP 10 PERCENT yields at most 10 rows
                    // and tied rows past the limit are left out, unlike SQL Server.
                    if (p < t.Count && t[p].Is("PERCENT")) t.RemoveAt(p);
                    if (p + 1 < t.Count && t[p].Is("WITH") && t[p + 1].Is("TIES")) t.RemoveRange(p, 2);
                }
                int end = p, dep = 0;
                for (; end < t.Count; end++)
                {
                    if (t[end].Is("(")) dep++; else if (t[end].Is(")") && --dep < 0) break;
                    if (dep == 0 && (SelectEnd.Contains(t[end].U) || t[end].Is(";"))) break;
                }
                var items = new List<int> { p }; dep = 0;
                for (int j = p; j < end; j++) { if (t[j].Is("(")) dep++; else if (t[j].Is(")")) dep--; else if (dep == 0 && t[j].Is(",")) items.Add(j + 1); }
                for (int x = items.Count - 1; x >= 0; x--)
                {
                    int a = items[x], b = x + 1 < items.Count ? items[x + 1] - 1 : end;
                    if (b - a >= 3 && t[a].IsName && t[a + 1].Is("="))
                    {
                        var alias = t[a].T; t.Insert(b, new Tok('w', "AS")); t.Insert(b + 1, new Tok('q', alias)); t.RemoveRange(a, 2);
                    }
                }
                if (top != null)
                {
                    dep = 0; int e2 = s + 1;
                    for (; e2 < t.Count; e2++)
                    {
                        if (t[e2].Is("(")) dep++; else if (t[e2].Is(")") && --dep < 0) break;
                        if (dep == 0 && (t[e2].Is(";") || t[e2].Is("UNION"))) break;
                    }
                    top.Insert(0, new Tok('w', "LIMIT")); t.InsertRange(e2, top);
                }
            }
            return Render(t);
        }

        // CREATE TABLE / INDEX in SQLite's terms: IDENTITY column as INTEGER PRIMARY KEY AUTOINCREMENT,
        // no (max), CLUSTERED, WITH (options), ON [PRIMARY].
        public static List<Tok> CleanCreate(List<Tok> t)
        {
            t = new List<Tok>(t);
            for (int i = 0; i < t.Count; i++)
            {
                if (t[i].Is("CLUSTERED") || t[i].Is("NONCLUSTERED") || t[i].Is("ROWGUIDCOL")) { t.RemoveAt(i--); continue; }
                if ((t[i].Is("ON") || t[i].Is("TEXTIMAGE_ON")) && i + 1 < t.Count && t[i + 1].IsName && t[i + 1].T.Equals("PRIMARY", StringComparison.OrdinalIgnoreCase) && (i + 2 >= t.Count || !t[i + 2].Is("KEY"))) { t.RemoveRange(i--, 2); continue; }
                if (t[i].Is("WITH") && i + 1 < t.Count && t[i + 1].Is("(") && i > 0 && t[i - 1].Is(")")) { t.RemoveRange(i, Match(t, i + 1) - i + 1); i--; continue; }
                if (t[i].Is("(") && i + 2 < t.Count && t[i + 1].Is("max") && t[i + 2].Is(")")) { t.RemoveRange(i--, 3); continue; }
                if (t[i].Is("NOT") && i + 2 < t.Count && t[i + 1].Is("FOR") && t[i + 2].Is("REPLICATION")) { t.RemoveRange(i--, 3); continue; }
            }
            if (t.Count < 3 || !t[1].Is("TABLE")) return t;
            int open = t.FindIndex(x => x.Is("("));
            if (open < 0) return t;
            int close = Match(t, open);
            var parts = Split(t, open + 1, close);
            var ident = parts.FirstOrDefault(p => p.Any(x => x.Is("IDENTITY")));
            var name = ident?[0];
            var res = t.GetRange(0, open + 1);
            for (int x = 0; x < parts.Count; x++)
            {
                var p = parts[x];
                if (x > 0) res.Add(new Tok('o', ","));
                // The declared type and any IDENTITY seed and increment are dropped, so
                // IDENTITY(100, 5) numbers rows 1, 2, 3 here rather than 100, 105, 110.
                if (p == ident) { res.Add(name); res.AddRange(Lex("INTEGER PRIMARY KEY AUTOINCREMENT")); continue; }
                // text compares without regard to case, as under SQL Server's default collation
                if (p.Count > 1 && p[0].IsName && p[1].IsName && !Regex.IsMatch(p[0].U, "^(CONSTRAINT|PRIMARY|UNIQUE|FOREIGN|CHECK|INDEX)$") && Regex.IsMatch(p[1].T, "char|text", RegexOptions.IgnoreCase) && !p.Any(y => y.Is("COLLATE")))
                {
                    p = new List<Tok>(p); int at = p.Count > 2 && p[2].Is("(") ? Match(p, 2) + 1 : 2;
                    p.InsertRange(at, Lex("COLLATE NOCASE"));
                }
                int pk = p.FindIndex(y => y.Is("PRIMARY"));
                if (ident != null && pk >= 0 && pk + 1 < p.Count && p[pk + 1].Is("KEY"))
                {
                    bool tableLevel = p[0].Is("CONSTRAINT") || p[0].Is("PRIMARY");
                    if (tableLevel && pk + 2 < p.Count && p[pk + 2].Is("("))
                    {
                        var cols = Split(p, pk + 3, Match(p, pk + 2));
                        if (cols.Count == 1 && cols[0][0].T.Equals(name.T, StringComparison.OrdinalIgnoreCase)) { res.RemoveAt(res.Count - 1); continue; }
                    }
                    p = new List<Tok>(p); p[pk] = new Tok('w', "UNIQUE"); p.RemoveAt(pk + 1);
                }
                res.AddRange(p);
            }
            res.Add(new Tok('o', ")"));
            return res;
        }
    }
}
