// Stands in for the Jet/ACE OLE DB provider: Access (Jet) SQL translated to SQLite and run on the file.
// Handled: ? and @name parameters, "double-quoted" strings, #date# literals, TRUE/FALSE, & concatenation,
// TOP n, DISTINCTROW, MOD, Jet functions (IIf, Nz, IsNull, Left, Right, Mid, Len, CLng, Format, Now, Date, ...),
// T-SQL table hints and dbo. prefixes (for the METrack view), external files (`FROM t IN "file"`),
// SELECT ... INTO, CREATE TABLE with Access types (counter, text(n), memo, ...), ALTER TABLE ADD/ALTER/DROP
// COLUMN, ADD PRIMARY KEY / FOREIGN KEY / CONSTRAINT (table rebuilt), DROP INDEX i ON t, and the ODBC pull
// `... FROM t IN '' [ODBC;Driver=...;Server=...;Database=...]` (read through SqlClient).
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Globalization;
using System.Linq;
using System.Text;

namespace OleDbStandIn
{
    internal enum TK { Ws, Word, Bracket, Str, Date, Num, Param, Op }

    internal sealed class Tok
    {
        public TK Kind;
        public string Text;
        public Tok(TK k, string t) { Kind = k; Text = t; }
        public override string ToString() { return Text; }
        public bool Is(string word) { return Kind == TK.Word && string.Equals(Text, word, StringComparison.OrdinalIgnoreCase); }
        public bool IsOp(string op) { return Kind == TK.Op && Text == op; }
        /// <summary>An identifier: a bare word or a [bracketed] name; its name without brackets.</summary>
        public string Name { get { return Kind == TK.Bracket ? Text.Substring(1, Text.Length - 2) : Text; } }
    }

    internal static class AccessSql
    {
        // ---------------------------------------------------------------- tokenizer
        public static List<Tok> Tokenize(string sql)
        {
            var list = new List<Tok>();
            int i = 0, n = sql.Length;
            while (i < n)
            {
                char c = sql[i];
                int start = i;
                if (char.IsWhiteSpace(c))
                {
                    while (i < n && char.IsWhiteSpace(sql[i])) i++;
                    list.Add(new Tok(TK.Ws, " "));
                }
                else if (c == '\'' || c == '"')
                {
                    var sb = new StringBuilder();
                    i++;
                    while (i < n)
                    {
                        if (sql[i] == c)
                        {
                            if (i + 1 < n && sql[i + 1] == c) { sb.Append(c); i += 2; continue; }
                            i++;
                            break;
                        }
                        sb.Append(sql[i++]);
                    }
                    list.Add(new Tok(TK.Str, "'" + sb.ToString().Replace("'", "''") + "'"));
                }
                else if (c == '[')
                {
                    // An unclosed bracket is taken to run to the end of the text. Jet instead
                    // rejects such a statement with a syntax error.
                    int close = sql.IndexOf(']', i + 1);
                    if (close < 0) close = n - 1;
                    list.Add(new Tok(TK.Bracket, sql.Substring(i, close - i + 1)));
                    i = close + 1;
                }
                else if (c == '`')
                {
                    int close = sql.IndexOf('`', i + 1);
                    if (close < 0) close = n - 1;
                    list.Add(new Tok(TK.Bracket, "[" + sql.Substring(i + 1, close - i - 1) + "]"));
                    i = close + 1;
                }
                else if (c == '#' && IsDateLiteral(sql, i, out int end))
                {
                    string inner = sql.Substring(i + 1, end - i - 1);
                    DateTime d;
                    if (!AccessTypes.TryParseDate(inner, out d)) throw new FormatException("Syntax error in date in query expression '#" + inner + "#'.");
                    list.Add(new Tok(TK.Date, "'" + AccessTypes.FormatDate(d) + "'"));
                    i = end + 1;
                }
                else if (char.IsDigit(c) || (c == '.' && i + 1 < n && char.IsDigit(sql[i + 1])))
                {
                    while (i < n && (char.IsLetterOrDigit(sql[i]) || sql[i] == '.')) i++;
                    // exponent sign
                    while (i < n && (sql[i] == '+' || sql[i] == '-') && (sql[i - 1] == 'e' || sql[i - 1] == 'E') && char.IsDigit(sql[start]))
                    {
                        i++;
                        while (i < n && char.IsDigit(sql[i])) i++;
                    }
                    list.Add(new Tok(TK.Num, sql.Substring(start, i - start)));
                }
                else if (c == '?')
                {
                    list.Add(new Tok(TK.Param, "?"));
                    i++;
                }
                else if (c == '@' && i + 1 < n && (char.IsLetterOrDigit(sql[i + 1]) || sql[i + 1] == '_'))
                {
                    i++;
                    while (i < n && (char.IsLetterOrDigit(sql[i]) || sql[i] == '_')) i++;
                    list.Add(new Tok(TK.Param, sql.Substring(start, i - start)));
                }
                else if (char.IsLetter(c) || c == '_' || c > 127)
                {
                    while (i < n && (char.IsLetterOrDigit(sql[i]) || sql[i] == '_' || sql[i] == '$' || (sql[i] > 127 && !char.IsWhiteSpace(sql[i])))) i++;
                    list.Add(new Tok(TK.Word, sql.Substring(start, i - start)));
                }
                else
                {
                    string two = i + 1 < n ? sql.Substring(i, 2) : null;
                    if (two == "<>" || two == "<=" || two == ">=" || two == "!=" || two == "||") { list.Add(new Tok(TK.Op, two)); i += 2; }
                    else { list.Add(new Tok(TK.Op, c.ToString())); i++; }
                }
            }
            return list;
        }

        static bool IsDateLiteral(string sql, int i, out int end)
        {
            end = sql.IndexOf('#', i + 1);
            if (end < 0) return false;
            string inner = sql.Substring(i + 1, end - i - 1);
            if (inner.Length == 0 || inner.Length > 40 || inner.IndexOf('\n') >= 0) return false;
            foreach (char ch in inner) if (!(char.IsLetterOrDigit(ch) || " /-:.,".IndexOf(ch) >= 0)) return false;
            return true;
        }

        static string Join(IEnumerable<Tok> toks) { return string.Concat(toks.Select(t => t.Text)); }

        static int NextSig(List<Tok> t, int i) { i++; while (i < t.Count && t[i].Kind == TK.Ws) i++; return i; }
        static int PrevSig(List<Tok> t, int i) { i--; while (i >= 0 && t[i].Kind == TK.Ws) i--; return i; }
        static bool IsIdent(Tok t) { return t.Kind == TK.Word || t.Kind == TK.Bracket; }

        // Jet function names that SQLite lacks, treats as keywords or gives other meanings.
        static readonly Dictionary<string, string> Renames = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase)
        {
            { "left", "jet_left" }, { "right", "jet_right" }, { "isnull", "jet_isnull" }, { "format", "jet_format" },
            { "date", "jet_date" }, { "time", "jet_time" }, { "instr", "jet_instr" }, { "int", "jet_int" },
            { "replace", "jet_replace" }, { "round", "jet_round" }, { "str", "jet_str" }, { "string", "jet_string" },
            { "trim", "jet_trim" }, { "ltrim", "jet_ltrim" }, { "rtrim", "jet_rtrim" },
        };

        // ---------------------------------------------------------------- statement translation
        internal sealed class Translated
        {
            public string Sql;
            public List<string> Markers = new List<string>();  // one entry per parameter marker: "?" or "@name"
            public List<KeyValuePair<string, string>> Attach = new List<KeyValuePair<string, string>>(); // alias -> file
            public OdbcSource Odbc;                            // `IN '' [ODBC;...]` source, if any
            public int TableRefs = 1;                          // tables the statement reads (1 + joins + FROM commas)
        }

        internal sealed class OdbcSource
        {
            public string RemoteTable, Table, ConnectString;
        }

        /// <summary>Translates a query or DML statement from Access SQL to SQLite.</summary>
        public static Translated Translate(List<Tok> t)
        {
            var r = new Translated();
            // a trailing ';' is allowed by Jet
            int end = PrevSig(t, t.Count);
            if (end >= 0 && t[end].IsOp(";")) t = t.Take(end).ToList();
            var o = new List<Tok>();
            // per parenthesis depth: pending LIMIT of a SELECT TOP n, and whether we are in UPDATE ... SET (assignments)
            var limits = new Dictionary<int, string>();
            var inSet = new Dictionary<int, bool>();
            int depth = 0;
            bool inFrom = false;
            for (int i = 0; i < t.Count; i++)
            {
                var k = t[i];
                if (k.IsOp("("))
                {
                    // T-SQL table hint: (nolock)
                    int a = NextSig(t, i);
                    if (a < t.Count && t[a].Is("nolock"))
                    {
                        int b = NextSig(t, a);
                        if (b < t.Count && t[b].IsOp(")"))
                        {
                            int p = PrevSig(o, o.Count);
                            if (p >= 0 && o[p].Is("with")) o.RemoveRange(p, o.Count - p);
                            i = b;
                            continue;
                        }
                    }
                    depth++;
                    o.Add(k);
                    continue;
                }
                if (k.IsOp(")"))
                {
                    string lim;
                    if (limits.TryGetValue(depth, out lim)) { o.Add(new Tok(TK.Ws, " ")); o.Add(new Tok(TK.Word, "LIMIT " + lim)); limits.Remove(depth); }
                    inSet.Remove(depth);
                    depth--;
                    o.Add(k);
                    continue;
                }
                if (k.Kind == TK.Param) { r.Markers.Add(k.Text); o.Add(new Tok(TK.Param, "?")); continue; }
                if (k.Is("join")) r.TableRefs++;
                if (k.IsOp(",") && depth == 0 && inFrom) r.TableRefs++;
                if (depth == 0 && k.Kind == TK.Word)
                {
                    if (k.Is("from")) inFrom = true;
                    else if (k.Is("where") || k.Is("group") || k.Is("order") || k.Is("having") || k.Is("union")) inFrom = false;
                }
                // & becomes SQLite's ||, which gives NULL when either side is NULL. Jet's & treats
                // Null as an empty string, so 'a' & Null is 'a' in Jet but NULL here.
                if (k.IsOp("&")) { o.Add(new Tok(TK.Op, "||")); continue; }
                if (k.Kind == TK.Bracket && string.Equals(k.Name, "dbo", StringComparison.OrdinalIgnoreCase))
                {
                    int a = NextSig(t, i);
                    if (a < t.Count && t[a].IsOp(".")) { i = a; continue; }
                }
                if (k.Kind == TK.Word)
                {
                    // dbo.Name -> Name
                    if (k.Is("dbo") || (k.Kind == TK.Bracket && string.Equals(k.Name, "dbo", StringComparison.OrdinalIgnoreCase)))
                    {
                        int a = NextSig(t, i);
                        if (a < t.Count && t[a].IsOp(".")) { i = a; continue; }
                    }
                    if (k.Is("select"))
                    {
                        o.Add(k);
                        int a = NextSig(t, i);
                        // DISTINCTROW becomes DISTINCT, which drops rows whose selected fields
                        // repeat. Jet's DISTINCTROW drops only rows whose whole underlying records
                        // repeat, so the same query can return fewer rows here.
                        if (a < t.Count && (t[a].Is("distinct") || t[a].Is("distinctrow") || t[a].Is("all")))
                        {
                            o.Add(new Tok(TK.Ws, " "));
                            o.Add(new Tok(TK.Word, t[a].Is("all") ? "ALL" : "DISTINCT"));
                            i = a;
                            a = NextSig(t, i);
                        }
                        if (a < t.Count && t[a].Is("top"))
                        {
                            int b = NextSig(t, a);
                            if (b < t.Count && t[b].Kind == TK.Num)
                            {
                                // TOP n becomes LIMIT n, which stops at exactly n rows. Jet's TOP
                                // also returns every row tied with the nth under ORDER BY, so TOP
                                // 2 over values 5, 4, 4 gives three rows in Jet and two here.
                                limits[depth] = t[b].Text;
                                i = b;
                                int c = NextSig(t, i);
                                // PERCENT is dropped, so TOP 10 PERCENT returns 10 rows. Jet
                                // returns that share of the rows instead: 10 of 100, or 50 of 500.
                                if (c < t.Count && t[c].Is("percent")) i = c;   // TOP n PERCENT: taken as TOP n
                            }
                        }
                        continue;
                    }
                    if (k.Is("distinctrow")) { o.Add(new Tok(TK.Word, "DISTINCT")); continue; }
                    // DELETE * FROM t / DELETE t.* FROM t
                    if (k.Is("delete"))
                    {
                        o.Add(k);
                        int from = NextSig(t, i);
                        int j = from;
                        while (j < t.Count && !t[j].Is("from") && (t[j].Kind == TK.Ws || t[j].IsOp("*") || t[j].IsOp(".") || IsIdent(t[j]))) j++;
                        if (j < t.Count && t[j].Is("from") && j > from) { o.Add(new Tok(TK.Ws, " ")); i = j - 1; }
                        continue;
                    }
                    if (k.Is("set")) { inSet[depth] = true; o.Add(k); continue; }
                    if (k.Is("where") || k.Is("from")) { inSet[depth] = false; o.Add(k); continue; }
                    if (k.Is("mod")) { o.Add(new Tok(TK.Op, "%")); continue; }
                    if (k.Is("true") || k.Is("false") || k.Is("yes") && IsValueSlot(t, i) || k.Is("no") && IsValueSlot(t, i))
                    {
                        bool val = k.Is("true") || k.Is("yes");
                        int p = PrevSig(o, o.Count);
                        bool assign = inSet.TryGetValue(depth, out bool s) && s;
                        if (!assign && p >= 0 && (o[p].IsOp("=") || o[p].IsOp("<>") || o[p].IsOp("!=")))
                        {
                            // Jet's True is -1; a stored 1 (e.g. copied from SQL Server) is true as well.
                            bool eq = o[p].IsOp("=");
                            // As a worked case, `x = True` becomes `x <> 0` and `x <> False`
                            // becomes `x <> 0`, while `x = False` becomes `x = 0`. Jet compares
                            // with -1 itself, so there `x = True` leaves out rows holding 1.
                            o[p] = new Tok(TK.Op, (eq == val) ? "<>" : "=");
                            o.Add(new Tok(TK.Num, "0"));
                            continue;
                        }
                        o.Add(new Tok(TK.Num, val ? "-1" : "0"));
                        continue;
                    }
                    // external file:  <table> IN 'file'   /   <table> IN '' [ODBC;...]
                    if (k.Is("in"))
                    {
                        int a = NextSig(t, i);
                        int p = PrevSig(o, o.Count);
                        if (a < t.Count && t[a].Kind == TK.Str && p >= 0 && IsIdent(o[p]))
                        {
                            string file = Unquote(t[a].Text);
                            int b = NextSig(t, a);
                            string alias = "ext" + (r.Attach.Count + (r.Odbc != null ? 1 : 0) + 1);
                            if (b < t.Count && t[b].Kind == TK.Bracket && t[b].Name.StartsWith("ODBC;", StringComparison.OrdinalIgnoreCase))
                            {
                                r.Odbc = new OdbcSource { RemoteTable = o[p].Name, Table = "odbc_" + o[p].Name, ConnectString = t[b].Name.Substring(5) };
                                o[p] = new Tok(TK.Word, "temp." + Engine.Q(r.Odbc.Table));
                                i = b;
                                continue;
                            }
                            if (file.Length > 0)
                            {
                                r.Attach.Add(new KeyValuePair<string, string>(alias, file));
                                o[p] = new Tok(TK.Word, alias + "." + (o[p].Kind == TK.Bracket ? o[p].Text : Engine.Q(o[p].Text)));
                                i = a;
                                continue;
                            }
                        }
                    }
                    // Jet function names
                    string renamed;
                    if (Renames.TryGetValue(k.Text, out renamed))
                    {
                        int a = NextSig(t, i);
                        int p = PrevSig(t, i);
                        bool qualified = p >= 0 && t[p].IsOp(".");
                        if (a < t.Count && t[a].IsOp("(") && !qualified) { o.Add(new Tok(TK.Word, renamed)); continue; }
                    }
                }
                o.Add(k);
            }
            string lim2;
            if (limits.TryGetValue(0, out lim2)) { o.Add(new Tok(TK.Ws, " ")); o.Add(new Tok(TK.Word, "LIMIT " + lim2)); }
            r.Sql = Join(o);
            return r;
        }

        static bool IsValueSlot(List<Tok> t, int i)
        {
            int p = PrevSig(t, i);
            return p >= 0 && (t[p].IsOp("=") || t[p].IsOp("<>") || t[p].IsOp(",") || t[p].IsOp("("));
        }

        static string Unquote(string s)
        {
            if (s.Length >= 2 && s[0] == '\'') return s.Substring(1, s.Length - 2).Replace("''", "'");
            return s;
        }

        // ---------------------------------------------------------------- running a command
        public static ResultSet Run(Engine engine, string sql, OleDbParameterCollection parameters, bool keyInfo)
        {
            var toks = Tokenize(sql);
            int f = NextSig(toks, -1);
            if (f >= toks.Count) throw new OleDbStandIn.SqliteException("Invalid SQL statement; expected 'DELETE', 'INSERT', 'PROCEDURE', 'SELECT', or 'UPDATE'.");
            var first = toks[f];
            if (first.Is("create"))
            {
                int a = NextSig(toks, f);
                if (a < toks.Count && toks[a].Is("table")) return Ddl.CreateTable(engine, toks, a);
                return Ddl.CreateOther(engine, toks);
            }
            if (first.Is("alter")) return Ddl.AlterTable(engine, toks, f);
            if (first.Is("drop")) return Ddl.Drop(engine, toks, f);
            if (first.Is("select"))
            {
                int into = FindTopLevel(toks, f, "into", "from");
                if (into >= 0) return SelectInto(engine, toks, into, parameters);
            }
            NormalizeDates(engine, toks);
            TextBooleans(engine, toks);
            TextPlus(engine, toks);
            var tr = Translate(toks);
            return Execute(engine, tr, parameters, keyInfo);
        }

        static readonly System.Text.RegularExpressions.Regex IsoT = new System.Text.RegularExpressions.Regex(@"^'\d{4}-\d{2}-\d{2}T\d{2}:\d{2}:\d{2}(\.\d+)?'$");

        /// <summary>Dates are kept as 'yyyy-MM-dd HH:mm:ss' text: a string literal compared with, assigned or inserted into a
        /// date column is written in that form (Jet converts such strings to dates), as is any ISO 'yyyy-MM-ddTHH:mm:ss'.</summary>
        static void NormalizeDates(Engine engine, List<Tok> t)
        {
            HashSet<string> dates = null;
            Func<Tok, bool> isDateCol = k =>
            {
                if (!IsIdent(k)) return false;
                if (dates == null) dates = engine.DateColumns;
                string name = k.Name;
                int dot = name.LastIndexOf('.');
                if (k.Kind == TK.Word && dot >= 0) name = name.Substring(dot + 1);
                return dates.Contains(name);
            };
            Action<int> canon = i =>
            {
                DateTime d;
                string v = Unquote(t[i].Text);
                if (v.Length > 0 && AccessTypes.TryParseDate(v, out d)) t[i] = new Tok(TK.Str, "'" + AccessTypes.FormatDate(d) + "'");
            };
            string[] ops = { "=", "<>", "<", ">", "<=", ">=", "!=" };
            for (int i = 0; i < t.Count; i++)
            {
                if (t[i].Kind != TK.Str) continue;
                if (IsoT.IsMatch(t[i].Text)) { canon(i); continue; }
                int p = PrevSig(t, i), n = NextSig(t, i);
                if (p >= 1 && t[p].Kind == TK.Op && ops.Contains(t[p].Text) && isDateCol(t[PrevSig(t, p)])) { canon(i); continue; }
                if (n < t.Count && t[n].Kind == TK.Op && ops.Contains(t[n].Text))
                {
                    int m = NextSig(t, n);
                    if (m < t.Count && isDateCol(t[m])) { canon(i); continue; }
                }
            }
            // INSERT INTO t (c1, c2, ...) VALUES (v1, v2, ...)
            ForInsertValues(t, (col, i) => { if (isDateCol(t[col])) canon(i); });
        }

        /// <summary>'True' / 'False' text compared with or assigned to a Yes/No column is taken as the Boolean (as the
        /// SQL Server form of the project's queries, run on the Access backup, writes it).</summary>
        static void TextBooleans(Engine engine, List<Tok> t)
        {
            HashSet<string> bools = null;
            Func<int, bool> isBool = i =>
            {
                if (i < 0 || i >= t.Count || !IsIdent(t[i])) return false;
                if (bools == null) bools = engine.BoolColumns;
                return bools.Contains(t[i].Name);
            };
            string[] ops = { "=", "<>", "!=" };
            for (int i = 0; i < t.Count; i++)
            {
                if (t[i].Kind != TK.Str) continue;
                string v = Unquote(t[i].Text).Trim();
                bool isTrue = string.Equals(v, "true", StringComparison.OrdinalIgnoreCase), isFalse = string.Equals(v, "false", StringComparison.OrdinalIgnoreCase);
                if (!isTrue && !isFalse) continue;
                int p = PrevSig(t, i), n = NextSig(t, i);
                bool near = (p >= 1 && t[p].Kind == TK.Op && ops.Contains(t[p].Text) && isBool(PrevSig(t, p))) ||
                            (n < t.Count && t[n].Kind == TK.Op && ops.Contains(t[n].Text) && isBool(NextSig(t, n)));
                if (near) t[i] = new Tok(TK.Word, isTrue ? "True" : "False");
            }
            ForInsertValues(t, (col, i) =>
            {
                if (!isBool(col)) return;
                string v = Unquote(t[i].Text).Trim();
                if (string.Equals(v, "true", StringComparison.OrdinalIgnoreCase)) t[i] = new Tok(TK.Word, "True");
                else if (string.Equals(v, "false", StringComparison.OrdinalIgnoreCase)) t[i] = new Tok(TK.Word, "False");
            });
        }

        /// <summary>For INSERT INTO t (c1, ...) VALUES (v1, ...): calls back with (column token index, value index)
        /// for each value that is a string literal.</summary>
        static void ForInsertValues(List<Tok> t, Action<int, int> each)
        {
            int f = NextSig(t, -1);
            if (f >= t.Count || !t[f].Is("insert")) return;
            int open = t.FindIndex(f, k => k.IsOp("("));
            int values = t.FindIndex(f, k => k.Is("values"));
            if (open < 0 || values < 0 || open > values) return;
            var cols = new List<int>();
            for (int i = open + 1; i < values && !t[i].IsOp(")"); i++) if (IsIdent(t[i])) cols.Add(i);
            int vopen = NextSig(t, values);
            if (vopen >= t.Count || !t[vopen].IsOp("(")) return;
            int depth = 0, idx = 0;
            for (int i = vopen + 1; i < t.Count; i++)
            {
                if (t[i].IsOp("(")) depth++;
                else if (t[i].IsOp(")")) { if (depth == 0) break; depth--; }
                else if (depth == 0 && t[i].IsOp(",")) idx++;
                else if (depth == 0 && t[i].Kind == TK.Str && idx < cols.Count) each(cols[idx], i);
            }
        }

        /// <summary>Jet's + joins text: between two text operands (text columns or string literals) it becomes ||.</summary>
        static void TextPlus(Engine engine, List<Tok> t)
        {
            HashSet<string> text = null;
            Func<int, bool> isText = i =>
            {
                if (i < 0 || i >= t.Count) return false;
                if (t[i].Kind == TK.Str) return true;
                if (!IsIdent(t[i])) return false;
                if (text == null) text = engine.TextColumns;
                string name = t[i].Name;
                int dot = name.LastIndexOf('.');
                if (t[i].Kind == TK.Word && dot >= 0) name = name.Substring(dot + 1);
                return text.Contains(name);
            };
            for (int i = 0; i < t.Count; i++)
            {
                if (!t[i].IsOp("+")) continue;
                int p = PrevSig(t, i), n = NextSig(t, i);
                // a qualified name on the right: table.column
                int last = n;
                while (last + 2 < t.Count && t[last + 1].IsOp(".") && IsIdent(t[last + 2])) last += 2;
                if (isText(p) && isText(last)) t[i] = new Tok(TK.Op, "||");
            }
        }

        /// <summary>Index of a top-level keyword before the stop keyword, or -1.</summary>
        static int FindTopLevel(List<Tok> t, int from, string word, string stop)
        {
            int depth = 0;
            for (int i = from; i < t.Count; i++)
            {
                if (t[i].IsOp("(")) depth++;
                else if (t[i].IsOp(")")) depth--;
                else if (depth == 0 && t[i].Is(stop)) return -1;
                else if (depth == 0 && t[i].Is(word)) return i;
            }
            return -1;
        }

        static List<object> Bind(List<string> markers, OleDbParameterCollection parameters)
        {
            var args = new List<object>();
            int pos = 0;
            foreach (var m in markers)
            {
                OleDbParameter p = null;
                // An @name marker is looked up by name first and falls back to its position. Jet's
                // OLE DB provider binds by position only and ignores names, so there only the
                // order of the Parameters collection decides.
                if (m != "?" && parameters != null)
                {
                    int byName = parameters.IndexOf(m);
                    if (byName >= 0) p = parameters[byName];
                }
                if (p == null && parameters != null && pos < parameters.Count) p = parameters[pos];
                pos++;
                if (p == null) throw new OleDbStandIn.SqliteException("No value given for one or more required parameters.");
                args.Add(p.BoundValue());
            }
            return args;
        }

        internal static ResultSet Execute(Engine engine, Translated tr, OleDbParameterCollection parameters, bool keyInfo)
        {
            var args = Bind(tr.Markers, parameters);
            var attached = new List<string>();
            try
            {
                foreach (var a in tr.Attach)
                {
                    string path = ConnectionInfo.LocalPath(a.Value);
                    if (!System.IO.File.Exists(path)) throw new OleDbStandIn.SqliteException("Could not find file '" + a.Value + "'.");
                    engine.Execute("ATTACH DATABASE ? AS " + a.Key, new object[] { path }, false);
                    attached.Add(a.Key);
                }
                if (tr.Odbc != null) Odbc.Fetch(engine, tr.Odbc);
                return engine.Execute(tr.Sql, args, keyInfo, tr.TableRefs);
            }
            finally
            {
                foreach (var a in attached) { try { engine.Execute("DETACH DATABASE " + a, null, false); } catch (Exception) { } }
                if (tr.Odbc != null) { try { engine.Execute("DROP TABLE IF EXISTS temp." + Engine.Q(tr.Odbc.Table), null, false); } catch (Exception) { } }
            }
        }

        /// <summary>SELECT cols INTO target FROM ...: the new table takes the columns' Access types; the rows are copied.</summary>
        static ResultSet SelectInto(Engine engine, List<Tok> t, int into, OleDbParameterCollection parameters)
        {
            int a = NextSig(t, into);
            string target = t[a].Name;
            var rest = new List<Tok>();
            rest.AddRange(t.Take(into));
            rest.AddRange(t.Skip(a + 1));
            var tr = Translate(rest);
            var probe = new Translated { Sql = "SELECT * FROM (" + tr.Sql + ") WHERE 0", Markers = tr.Markers, Attach = tr.Attach, Odbc = tr.Odbc };
            var args = Bind(tr.Markers, parameters);
            var attached = new List<string>();
            try
            {
                foreach (var at in tr.Attach)
                {
                    string path = ConnectionInfo.LocalPath(at.Value);
                    if (!System.IO.File.Exists(path)) throw new OleDbStandIn.SqliteException("Could not find file '" + at.Value + "'.");
                    engine.Execute("ATTACH DATABASE ? AS " + at.Key, new object[] { path }, false);
                    attached.Add(at.Key);
                }
                if (tr.Odbc != null) Odbc.Fetch(engine, tr.Odbc);
                var shape = engine.Execute(tr.Sql, args, false);
                engine.SchemaChanged();
                if (engine.Tables().Any(x => string.Equals(x[0], target, StringComparison.OrdinalIgnoreCase)))
                    throw new OleDbStandIn.SqliteException("Table '" + target + "' already exists.");
                var defs = new List<string>();
                foreach (var c in shape.Columns)
                {
                    string decl = c.DeclType;
                    bool auto = false;
                    if (c.Table != null && c.Origin != null)
                    {
                        IntPtr dt, cs; int nn, pk, ai;
                        if (Native.sqlite3_table_column_metadata(engine.Handle, Native.Utf8z(c.Database), Native.Utf8z(c.Table), Native.Utf8z(c.Origin), out dt, out cs, out nn, out pk, out ai) == Native.SQLITE_OK)
                            auto = ai != 0;
                    }
                    if (string.IsNullOrEmpty(decl)) decl = DeclFor(c.DataType);
                    string def = Engine.Q(c.Name) + " " + (auto ? "INTEGER PRIMARY KEY AUTOINCREMENT" : decl);
                    if (!auto && c.DataType == typeof(string)) def += " COLLATE NOCASE";
                    defs.Add(def);
                }
                if (defs.Count(d => d.Contains("AUTOINCREMENT")) > 1)
                    defs = defs.Select(d => d.Replace("INTEGER PRIMARY KEY AUTOINCREMENT", "INTEGER")).ToList();
                engine.Execute("CREATE TABLE " + Engine.Q(target) + " (" + string.Join(", ", defs) + ")", null, false);
                var ins = engine.Execute("INSERT INTO " + Engine.Q(target) + " " + tr.Sql, args, false);
                return ins;
            }
            finally
            {
                foreach (var at in attached) { try { engine.Execute("DETACH DATABASE " + at, null, false); } catch (Exception) { } }
                if (tr.Odbc != null) { try { engine.Execute("DROP TABLE IF EXISTS temp." + Engine.Q(tr.Odbc.Table), null, false); } catch (Exception) { } }
            }
        }

        internal static string DeclFor(Type t)
        {
            if (t == typeof(int)) return "long";
            if (t == typeof(long)) return "bigint";
            if (t == typeof(short)) return "smallint";
            if (t == typeof(byte)) return "byte";
            if (t == typeof(double)) return "double";
            if (t == typeof(float)) return "single";
            if (t == typeof(decimal)) return "currency";
            if (t == typeof(bool)) return "bit";
            if (t == typeof(DateTime)) return "datetime";
            if (t == typeof(byte[])) return "oleobject";
            if (t == typeof(Guid)) return "guid";
            return "longtext";
        }
    }
}
