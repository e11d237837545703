// Stand-in for Microsoft SQL Server's T-SQL dialect: turns the T-SQL the program sends into statements that MariaDB
// runs in sql_mode MSSQL. Each SQL Server schema is one MariaDB database and the database part of a name is dropped.
// Only what MariaDB cannot parse is rewritten: three-part names, batches without ';', table-valued functions (kept
// as views), getdate(), ISNULL(a,b), CONVERT/CAST, TOP n, SYSTEM_USER, '+' on strings, '5OR', sys.*, DBCC CHECKIDENT,
// SET IDENTITY_INSERT and the plain T-SQL DDL of sql/.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;

namespace SqlServerStandIn
{
    enum T { Word, QName, Str, Num, Var, Op }

    sealed class Tok
    {
        public T K; public string S; public bool Sp; public bool N;
        public Tok(T k, string s, bool sp = true) { K = k; S = s; Sp = sp; }
        public string U => K == T.Word ? S.ToUpperInvariant() : null;
        public bool Is(string op) => K == T.Op && S == op;
        public bool IsName => K == T.Word || K == T.QName;
        public string Name => K == T.QName ? S.Substring(1, S.Length - 2).Replace(S[0] == '[' ? "]]" : "\"\"", S[0] == '[' ? "]" : "\"") : S;
        public string Value => S.Substring(1, S.Length - 2).Replace("''", "'");
        public static Tok Lit(string v) => new Tok(T.Str, "'" + v.Replace("'", "''") + "'");
        public static Tok W(string s) => new Tok(T.Word, s);
    }

    enum Act { Exec, NoOp, Option, Use }

    sealed class Stmt
    {
        public Act Act = Act.Exec; public string Kind; public List<Tok> Toks; public string Option; public bool On; public string Db;
        public string Sql => TSql.Emit(Toks);
    }

    static class TSql
    {
        static readonly HashSet<string> Starters = new HashSet<string> { "SELECT", "INSERT", "UPDATE", "DELETE", "SET", "DBCC", "CREATE", "DROP",
            "ALTER", "USE", "DECLARE", "EXEC", "EXECUTE", "WITH", "TRUNCATE", "BEGIN", "COMMIT", "ROLLBACK", "GRANT", "MERGE" };
        static readonly HashSet<string> Main = new HashSet<string> { "SELECT", "INSERT", "UPDATE", "DELETE" };

        public static List<Tok> Tokenize(string s)
        {
            var r = new List<Tok>(); int i = 0, n = s.Length; bool sp = false;
            while (i < n)
            {
                char c = s[i], d = i + 1 < n ? s[i + 1] : '\0'; int st = i;
                if (char.IsWhiteSpace(c)) { sp = true; i++; continue; }
                if (c == '-' && d == '-') { while (i < n && s[i] != '\n') i++; sp = true; continue; }
                if (c == '/' && d == '*')
                {
                    int depth = 0;
                    do { if (s[i] == '/' && i + 1 < n && s[i + 1] == '*') { depth++; i += 2; } else if (s[i] == '*' && i + 1 < n && s[i + 1] == '/') { depth--; i += 2; } else i++; }
                    while (i < n && depth > 0);
                    sp = true; continue;
                }
                Tok t;
                if (c == '\'' || ((c == 'N' || c == 'n') && d == '\''))
                {
                    bool nat = c != '\''; if (nat) i++; int b = i++;
                    while (i < n) { if (s[i] == '\'') { if (i + 1 < n && s[i + 1] == '\'') i += 2; else break; } else i++; }
                    if (i >= n) throw new SqlError(105, "Unclosed quotation mark after the character string '" + s.Substring(b + 1) + "'.");
                    t = new Tok(T.Str, s.Substring(b, ++i - b)) { N = nat };
                }
                else if (c == '[' || c == '"')
                {
                    char e = c == '[' ? ']' : '"'; i++;
                    while (i < n) { if (s[i] == e) { if (i + 1 < n && s[i + 1] == e) i += 2; else break; } else i++; }
                    if (i >= n) throw new SqlError(105, "Unclosed quotation mark after the identifier " + s.Substring(st) + ".");
                    t = new Tok(T.QName, s.Substring(st, ++i - st));
                }
                else if (c == '@')
                {
                    i++; if (d == '@') i++;
                    while (i < n && (char.IsLetterOrDigit(s[i]) || s[i] == '_' || s[i] == '#' || s[i] == '$' || s[i] == '@')) i++;
                    t = new Tok(T.Var, s.Substring(st, i - st));
                }
                else if (char.IsDigit(c) || (c == '.' && char.IsDigit(d)))
                {
                    if (c == '0' && (d == 'x' || d == 'X')) { i += 2; while (i < n && Uri.IsHexDigit(s[i])) i++; }
                    else
                    {
                        while (i < n && char.IsDigit(s[i])) i++;
                        if (i < n && s[i] == '.') { i++; while (i < n && char.IsDigit(s[i])) i++; }
                        if (i + 1 < n && (s[i] == 'e' || s[i] == 'E') && (char.IsDigit(s[i + 1]) || ((s[i + 1] == '+' || s[i + 1] == '-') && i + 2 < n && char.IsDigit(s[i + 2]))))
                        { i += 2; while (i < n && char.IsDigit(s[i])) i++; }
                    }
                    t = new Tok(T.Num, s.Substring(st, i - st));
                }
                else if (char.IsLetter(c) || c == '_' || c == '#')
                {
                    while (i < n && (char.IsLetterOrDigit(s[i]) || s[i] == '_' || s[i] == '#' || s[i] == '$' || s[i] == '@')) i++;
                    t = new Tok(T.Word, s.Substring(st, i - st));
                }
                else
                {
                    string two = i + 1 < n ? s.Substring(i, 2) : "";
                    i += two is "<>" or "!=" or ">=" or "<=" or "!<" or "!>" or "||" ? 2 : 1;
                    t = new Tok(T.Op, s.Substring(st, i - st));
                }
                t.Sp = sp; sp = false; r.Add(t);
            }
            return r;
        }

        public static string Emit(List<Tok> toks)
        {
            var sb = new StringBuilder(); Tok p = null;
            foreach (var t in toks)
            {
                bool word = t.K != T.Op, pword = p != null && p.K != T.Op;
                if (p != null && (t.Sp || (word && pword))) sb.Append(' ');
                sb.Append(t.S); p = t;
            }
            return sb.ToString();
        }

        // A T-SQL batch holds statements with or without ';' between them.
        public static List<List<Tok>> Split(List<Tok> toks)
        {
            var res = new List<List<Tok>>(); var cur = new List<Tok>(); int depth = 0;
            string kind = null; bool body = false, sel = false, set = false, values = false, main = false;
            for (int i = 0; i < toks.Count; i++)
            {
                var t = toks[i]; string u = t.U;
                if (depth == 0 && t.Is(";")) { if (cur.Count > 0) res.Add(cur); cur = new List<Tok>(); continue; }
                if (depth == 0 && u != null && cur.Count > 0 && Starters.Contains(u))
                {
                    string pu = cur[cur.Count - 1].U; bool next = i + 1 < toks.Count && toks[i + 1].Is("(");
                    bool cont = pu is "UNION" or "ALL" or "EXCEPT" or "INTERSECT" or "ON" || (u == "WITH" && next) || body
                        || (kind == "INSERT" && (u is "SELECT" or "WITH" or "EXEC" or "EXECUTE") && !sel && !values)
                        || (kind == "UPDATE" && u == "SET" && !set)
                        || (kind == "WITH" && !main && Main.Contains(u));
                    if (!cont) { res.Add(cur); cur = new List<Tok>(); }
                }
                if (cur.Count == 0) { kind = u; body = sel = set = values = main = false; }
                else if (depth == 0 && u != null)
                {
                    if (cur.Count == 1 && kind is "CREATE" or "ALTER" && u is "VIEW" or "FUNCTION" or "PROCEDURE" or "PROC" or "TRIGGER") body = true;
                    if (kind == "WITH" && !main && Main.Contains(u)) { main = true; kind = u; }
                    else if (kind == "INSERT" && u == "SELECT") sel = true;
                    else if (kind == "INSERT" && u == "VALUES") values = true;
                    else if (kind == "UPDATE" && u == "SET") set = true;
                }
                cur.Add(t); if (t.Is("(")) depth++; else if (t.Is(")")) depth--;
            }
            if (cur.Count > 0) res.Add(cur);
            return res;
        }

        public static List<Stmt> Translate(string batch, Dictionary<string, Tok> pars = null)
        {
            var list = new List<Stmt>();
            var toks = Tokenize(batch);
            if (pars != null)
                for (int i = 0; i < toks.Count; i++)
                    if (toks[i].K == T.Var && pars.TryGetValue(toks[i].S.ToLowerInvariant(), out var v)) toks[i] = new Tok(v.K, v.S, toks[i].Sp);
            foreach (var st in Split(toks)) list.Add(Statement(st));
            return list;
        }

        static Stmt Statement(List<Tok> t)
        {
            string u0 = t[0].U, u1 = t.Count > 1 ? t[1].U : null;
            var s = new Stmt { Kind = u0 == "WITH" ? t.Select(x => x.U).FirstOrDefault(x => x != null && Main.Contains(x)) ?? "SELECT" : u0, Toks = t };
            if (u0 == "SET" && t.Count > 1 && t[1].K == T.Word)
            {
                if (u1 is "FMTONLY" or "NO_BROWSETABLE" or "NOCOUNT") { s.Act = Act.Option; s.Option = u1; s.On = t.Count > 2 && t[2].U == "ON"; }
                else s.Act = Act.NoOp;   // IDENTITY_INSERT (MariaDB takes explicit identity values), ANSI_*, DATEFORMAT, ...
                return s;
            }
            if (u0 == "USE" && t.Count > 1) { s.Act = Act.Use; s.Db = t[1].Name; return s; }
            if (u0 == "CREATE" && u1 == "DATABASE") { s.Act = Act.NoOp; return s; }
            if (u0 == "CREATE" && u1 == "SCHEMA" && t.Count > 2) { s.Toks = new List<Tok> { Tok.W("CREATE"), Tok.W("DATABASE"), Tok.W("IF"), Tok.W("NOT"), Tok.W("EXISTS"), t[2] }; return s; }
            if (u0 is "BEGIN" or "COMMIT" or "ROLLBACK" && (t.Count == 1 || u1 is "TRAN" or "TRANSACTION" or "WORK"))
            { s.Toks = new List<Tok> { Tok.W(u0 == "BEGIN" ? "START TRANSACTION" : u0) }; return s; }
            if (u0 == "DBCC" && u1 == "CHECKIDENT")
            {
                // DBCC CHECKIDENT ('[d].[s].[t]', RESEED, n): the next identity is n + 1 (MariaDB keeps it above the highest ID).
                var args = Args(t, 2); var name = Tokenize(args[0][0].Value);
                if (args.Count < 3) { s.Act = Act.NoOp; return s; }
                var tt = new List<Tok> { Tok.W("ALTER"), Tok.W("TABLE") }; tt.AddRange(Names(name)); tt.Add(Tok.W("AUTO_INCREMENT")); tt.Add(new Tok(T.Op, "="));
                tt.Add(new Tok(T.Num, (long.Parse(Emit(args[2])) + 1).ToString())); s.Toks = tt; return s;
            }
            if (u0 is "CREATE" or "ALTER" && u1 == "FUNCTION") { s.Toks = Function(t); s.Kind = "CREATE"; return s; }
            if (u0 == "CREATE" && u1 == "TABLE" || u0 == "ALTER" && u1 == "TABLE") t = Ddl(t);
            s.Toks = Rewrite(t);
            return s;
        }

        // The arguments of the parenthesised group that starts at index 'open', split at top-level commas.
        static List<List<Tok>> Args(List<Tok> t, int open) => Args(t, open, Close(t, open));

        static List<List<Tok>> Args(List<Tok> t, int open, int close)
        {
            var r = new List<List<Tok>> { new List<Tok>() }; int d = 0;
            for (int i = open + 1; i < close; i++)
            {
                if (t[i].Is("(")) d++; else if (t[i].Is(")")) d--;
                if (d == 0 && t[i].Is(",")) { r.Add(new List<Tok>()); continue; }
                r[r.Count - 1].Add(t[i]);
            }
            return r;
        }

        static int Close(List<Tok> t, int open)
        {
            int d = 0;
            for (int i = open; i < t.Count; i++) { if (t[i].Is("(")) d++; else if (t[i].Is(")") && --d == 0) return i; }
            throw new SqlError(102, "Incorrect syntax: missing ')'.");
        }

        // The tokens of a multi-part name after the rewrite of names.
        static List<Tok> Names(List<Tok> t) => Rewrite(t);

        // An inline table-valued function becomes a view; its parameters take their default values.
        static List<Tok> Function(List<Tok> t)
        {
            int open = t.FindIndex(x => x.Is("(")), close = Close(t, open);
            var name = t.GetRange(2, open - 2); var pars = new Dictionary<string, List<Tok>>();
            foreach (var a in Args(t, open, close).Where(a => a.Count > 0))
            {
                int eq = a.FindIndex(x => x.Is("="));
                if (eq < 0) throw new SqlError(50000, "The stand-in keeps table-valued functions as views: parameter " + a[0].S + " needs a default value.");
                pars[a[0].S.ToLowerInvariant()] = a.GetRange(eq + 1, a.Count - eq - 1);
            }
            int ret = t.FindIndex(close, x => x.U == "RETURN");
            if (ret < 0) throw new SqlError(50000, "The stand-in takes only inline table-valued functions (RETURNS TABLE AS RETURN ...).");
            var body = t.GetRange(ret + 1, t.Count - ret - 1);
            if (body[0].Is("(") && Close(body, 0) == body.Count - 1) body = body.GetRange(1, body.Count - 2);
            var b = new List<Tok>();
            foreach (var x in body) if (x.K == T.Var && pars.TryGetValue(x.S.ToLowerInvariant(), out var v)) b.AddRange(v); else b.Add(x);
            var r = new List<Tok> { Tok.W("CREATE"), Tok.W("OR"), Tok.W("REPLACE"), Tok.W("VIEW") };
            r.AddRange(name); r.Add(Tok.W("AS")); r.AddRange(b);
            return Rewrite(r);
        }

        static readonly Dictionary<string, string> DdlTypes = new Dictionary<string, string> {
            ["NVARCHAR"] = "VARCHAR", ["NCHAR"] = "CHAR", ["NTEXT"] = "LONGTEXT", ["TEXT"] = "LONGTEXT", ["IMAGE"] = "LONGBLOB",
            ["UNIQUEIDENTIFIER"] = "CHAR(36)", ["DATETIME2"] = "DATETIME", ["SMALLDATETIME"] = "DATETIME", ["MONEY"] = "DECIMAL(19,4)" };

        // Column types and IDENTITY of CREATE/ALTER TABLE.
        static List<Tok> Ddl(List<Tok> t)
        {
            var r = new List<Tok>();
            for (int i = 0; i < t.Count; i++)
            {
                string u = t[i].U; bool grp = i + 1 < t.Count && t[i + 1].Is("(");
                if (u is "NVARCHAR" or "VARCHAR" or "VARBINARY" && grp && i + 2 < t.Count && t[i + 2].U == "MAX")
                { r.Add(new Tok(T.Word, u == "VARBINARY" ? "LONGBLOB" : "LONGTEXT", t[i].Sp)); i += 3; continue; }
                if (u == "IDENTITY") { r.Add(new Tok(T.Word, "AUTO_INCREMENT", true)); if (grp) i = Close(t, i + 1); continue; }
                if (u is "CLUSTERED" or "NONCLUSTERED" or "ROWGUIDCOL") continue;
                if (u != null && DdlTypes.TryGetValue(u, out var m) && !(r.Count > 0 && r[r.Count - 1].Is("."))) { r.Add(new Tok(T.Word, m, t[i].Sp)); continue; }
                r.Add(t[i]);
            }
            return r;
        }

        static readonly Dictionary<string, string> Funcs = new Dictionary<string, string> {
            ["ISNULL"] = "IFNULL", ["GETDATE"] = "NOW", ["GETUTCDATE"] = "UTC_TIMESTAMP", ["NEWID"] = "UUID", ["SCOPE_IDENTITY"] = "LAST_INSERT_ID" };

        public static List<Tok> Rewrite(List<Tok> src)
        {
            var t = new List<Tok>(src.Count + 8);
            // names: [db].[schema].[object] -> [schema].[object]; [db].sys.X and sys.X -> mssql_sys.X; FROM f(args) -> FROM f
            for (int i = 0; i < src.Count; i++)
            {
                var x = src[i];
                if (x.IsName && !(i > 0 && src[i - 1].Is(".")))
                {
                    int j = i; var parts = new List<Tok> { x };
                    while (j + 2 < src.Count && src[j + 1].Is(".") && (src[j + 2].IsName || src[j + 2].Is("*"))) { j += 2; parts.Add(src[j]); }
                    if (parts.Count > 1)
                    {
                        int sys = parts.FindIndex(p => p.K == T.Word && p.U == "SYS");
                        if (sys >= 0 && sys == parts.Count - 2 && sys <= 1) parts = new List<Tok> { new Tok(T.Word, "mssql_sys", x.Sp), parts[parts.Count - 1] };
                        else if (parts.Count >= 3) { parts.RemoveAt(0); parts[0] = new Tok(parts[0].K, parts[0].S, x.Sp); }
                        for (int k = 0; k < parts.Count; k++) { if (k > 0) t.Add(new Tok(T.Op, ".", false)); parts[k].Sp = k == 0 ? x.Sp : false; t.Add(parts[k]); }
                        i = j;
                        if (i + 1 < src.Count && src[i + 1].Is("(") && t.Count > parts.Count * 2 - 1 && t[t.Count - parts.Count * 2].U is "FROM" or "JOIN" or "APPLY")
                            i = Close(src, i + 1);
                        continue;
                    }
                }
                t.Add(x);
            }
            // functions, right to left so that inner calls are done first
            for (int i = t.Count - 1; i >= 0; i--)
            {
                string u = t[i].U; if (u == null) continue;
                bool call = i + 1 < t.Count && t[i + 1].Is("(") && !(i > 0 && t[i - 1].Is("."));
                if (call && Funcs.TryGetValue(u, out var f)) t[i] = new Tok(T.Word, f, t[i].Sp);
                else if (call && u == "DATEDIFF" && Args(t, i + 1).Count == 3) t[i] = new Tok(T.Word, "TIMESTAMPDIFF", t[i].Sp);
                else if (u == "SYSTEM_USER" && !call) { t.Insert(i + 1, new Tok(T.Op, "(", false)); t.Insert(i + 2, new Tok(T.Op, ")", false)); }
                else if (call && u is "CONVERT" or "CAST")
                {
                    int c = Close(t, i + 1); var a = Args(t, i + 1, c); List<Tok> expr, type;
                    if (u == "CONVERT") { type = a[0]; expr = a[1]; }
                    else
                    {
                        var all = t.GetRange(i + 2, c - i - 2); int d = 0, asAt = -1;
                        for (int k = 0; k < all.Count; k++) { if (all[k].Is("(")) d++; else if (all[k].Is(")")) d--; else if (d == 0 && all[k].U == "AS") asAt = k; }
                        if (asAt < 0) continue;
                        expr = all.GetRange(0, asAt); type = all.GetRange(asAt + 1, all.Count - asAt - 1);
                    }
                    var rep = Cast(expr, type); rep[0].Sp = t[i].Sp;
                    t.RemoveRange(i, c - i + 1); t.InsertRange(i, rep);
                }
            }
            // TOP n -> LIMIT n at the end of that SELECT
            for (int i = t.Count - 1; i >= 0; i--)
            {
                if (t[i].U != "TOP" || i == 0 || !(t[i - 1].U is "SELECT" or "DISTINCT" or "ALL")) continue;
                int e = i + 1; List<Tok> n;
                if (t[e].Is("(")) { int c = Close(t, e); n = t.GetRange(e + 1, c - e - 1); e = c + 1; } else { n = new List<Tok> { t[e] }; e++; }
                if (e < t.Count && t[e].U is "PERCENT") continue;
                int d = 0, end = e;
                for (; end < t.Count; end++)
                {
                    if (t[end].Is("(")) d++;
                    else if (t[end].Is(")") && --d < 0) break;
                    else if (d == 0 && t[end].U is "UNION" or "EXCEPT" or "INTERSECT") break;
                }
                var lim = new List<Tok> { Tok.W("LIMIT") }; lim.AddRange(n.Select(x => new Tok(x.K, x.S, x.Sp)));
                t.InsertRange(end, lim); t.RemoveRange(i, e - i);
            }
            // a + 'text' + b -> CONCAT(a, 'text', b)
            for (int i = 0; i < t.Count; i++)
            {
                if (!t[i].Is("+") || i == 0) continue;
                int s0 = OperandStart(t, i - 1); if (s0 < 0) continue;
                var ops = new List<(int, int)> { (s0, i - 1) }; int k = i;
                while (k < t.Count && t[k].Is("+")) { int e = OperandEnd(t, k + 1); if (e < 0) break; ops.Add((k + 1, e)); k = e + 1; }
                if (ops.Count < 2 || !ops.Any(o => o.Item1 == o.Item2 && t[o.Item1].K == T.Str)) { i = k - 1; continue; }
                var rep = new List<Tok> { new Tok(T.Word, "CONCAT", t[s0].Sp), new Tok(T.Op, "(", false) };
                for (int o = 0; o < ops.Count; o++) { if (o > 0) rep.Add(new Tok(T.Op, ",", false)); rep.AddRange(t.GetRange(ops[o].Item1, ops[o].Item2 - ops[o].Item1 + 1)); }
                rep.Add(new Tok(T.Op, ")", false));
                int last = ops[ops.Count - 1].Item2;
                t.RemoveRange(s0, last - s0 + 1); t.InsertRange(s0, rep); i = s0 + rep.Count - 1;
            }
            for (int i = 0; i < t.Count; i++)
            {
                // T-SQL needs no RECURSIVE for a recursive common table expression
                if (t[i].U == "WITH" && i + 2 < t.Count && t[i + 1].IsName && t[i + 1].U != "RECURSIVE" && (t[i + 2].U == "AS" || t[i + 2].Is("(")))
                    t.Insert(i + 1, Tok.W("RECURSIVE"));
                // N'...' is read in the connection's character set
                if (t[i].K == T.Str && t[i].N) t[i] = new Tok(T.Str, t[i].S, t[i].Sp);
            }
            return t;
        }

        static int OperandStart(List<Tok> t, int e)
        {
            var x = t[e];
            if (x.K is T.Str or T.Num or T.Var) return e;
            if (x.Is(")"))
            {
                int d = 0, s = e;
                for (; s >= 0; s--) { if (t[s].Is(")")) d++; else if (t[s].Is("(") && --d == 0) break; }
                if (s < 0) return -1;
                return s > 0 && t[s - 1].K == T.Word && !IsKeyword(t[s - 1]) ? NameStart(t, s - 1) : s;
            }
            return x.IsName && !IsKeyword(x) ? NameStart(t, e) : -1;
        }

        static int NameStart(List<Tok> t, int e) { while (e >= 2 && t[e - 1].Is(".") && t[e - 2].IsName) e -= 2; return e; }

        static int OperandEnd(List<Tok> t, int s)
        {
            if (s >= t.Count) return -1;
            var x = t[s];
            if (x.K is T.Str or T.Num or T.Var) return s;
            if (x.Is("(")) return Close(t, s);
            if (!x.IsName || IsKeyword(x)) return -1;
            while (s + 2 < t.Count && t[s + 1].Is(".") && t[s + 2].IsName) s += 2;
            return s + 1 < t.Count && t[s + 1].Is("(") ? Close(t, s + 1) : s;
        }

        static bool IsKeyword(Tok x) => x.K == T.Word && x.U is "SELECT" or "WHERE" or "AND" or "OR" or "NOT" or "ON" or "SET" or "CASE" or "WHEN"
            or "THEN" or "ELSE" or "END" or "AS" or "IN" or "IS" or "NULL" or "LIKE" or "BY" or "FROM" or "VALUES" or "RETURN";

        // CAST/CONVERT target types that MariaDB names differently; bit comes out of a BIT(1) column.
        static List<Tok> Cast(List<Tok> expr, List<Tok> type)
        {
            string u = type[0].U; string size = type.Count > 1 ? Emit(type.GetRange(1, type.Count - 1)) : "";
            if (u == "BIT")
            {
                var b = Tokenize("(SELECT [b] FROM [mssql_sys].[bits] WHERE [v] = (() <> 0))");
                b.InsertRange(b.Count - 5, expr); return b;
            }
            string m = u switch
            {
                "NVARCHAR" or "VARCHAR" or "NCHAR" or "CHAR" or "SYSNAME" => size.ToUpperInvariant().Contains("MAX") || size == "" ? "CHAR" : "CHAR" + size,
                "INT" or "INTEGER" or "BIGINT" or "SMALLINT" or "TINYINT" => "SIGNED",
                "DATETIME2" or "SMALLDATETIME" => "DATETIME",
                "FLOAT" or "REAL" => "DOUBLE",
                "MONEY" => "DECIMAL(19,4)",
                "NUMERIC" => "DECIMAL" + size,
                "UNIQUEIDENTIFIER" => "CHAR(36)",
                _ => Emit(type)
            };
            var r = new List<Tok> { Tok.W("CAST"), new Tok(T.Op, "(", false) }; r.AddRange(expr); r.Add(Tok.W("AS")); r.AddRange(Tokenize(m)); r.Add(new Tok(T.Op, ")", false));
            return r;
        }
    }

    sealed class SqlError : Exception
    {
        public int Number;
        public SqlError(int number, string message) : base(message) { Number = number; }
    }
}
