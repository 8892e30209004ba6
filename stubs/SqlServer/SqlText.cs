// Stands in for SQL Server: turns the T-SQL the project sends, and its T-SQL schema, into SQLite SQL.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;

namespace SqlServerStandIn
{
    public static class SqlText
    {
        const char Lit = '\u0001', Ident = '\u0002';

        /// <summary>Same length as s; literal, bracketed-name and comment contents blanked out.</summary>
        public static string Mask(string s)
        {
            var m = new StringBuilder(s);
            int i = 0;
            while (i < s.Length)
            {
                char c = s[i];
                if (c == '\'')
                {
                    int j = i + 1;
                    while (j < s.Length)
                    {
                        if (s[j] == '\'') { if (j + 1 < s.Length && s[j + 1] == '\'') { m[j] = Lit; m[j + 1] = Lit; j += 2; continue; } break; }
                        m[j] = Lit; j++;
                    }
                    i = j + 1;
                }
                else if (c == '[' || c == '"')
                {
                    char close = c == '[' ? ']' : '"';
                    int j = i + 1;
                    // A doubled ]] inside brackets ends the name here at the first ], whereas
                    // T-SQL reads ]] as an escaped bracket that stays part of the name.
                    while (j < s.Length && s[j] != close) { m[j] = Ident; j++; }
                    i = j + 1;
                }
                else if (c == '-' && i + 1 < s.Length && s[i + 1] == '-')
                {
                    int j = i;
                    while (j < s.Length && s[j] != '\n') { m[j] = ' '; j++; }
                    i = j;
                }
                else if (c == '/' && i + 1 < s.Length && s[i + 1] == '*')
                {
                    int end = s.IndexOf("*/", i + 2, StringComparison.Ordinal);
                    end = end < 0 ? s.Length : end + 2;
                    for (int j = i; j < end; j++) m[j] = ' ';
                    i = end;
                }
                else i++;
            }
            return m.ToString();
        }

        public static List<string> SplitStatements(string sql)
        {
            string mask = Mask(sql);
            var list = new List<string>();
            int start = 0;
            for (int i = 0; i < mask.Length; i++)
                if (mask[i] == ';') { list.Add(sql.Substring(start, i - start)); start = i + 1; }
            list.Add(sql.Substring(start));
            return list.Where(x => Mask(x).Trim().Length > 0).ToList();
        }

        /// <summary>Replaces every match found in the mask; repl gets the original text of the match.</summary>
        static string Rewrite(string s, Regex rx, Func<Match, string, string> repl)
        {
            string mask = Mask(s);
            var matches = rx.Matches(mask).Cast<Match>().ToList();
            for (int k = matches.Count - 1; k >= 0; k--)
            {
                Match m = matches[k];
                string r = repl(m, s.Substring(m.Index, m.Length));
                if (r != null) s = s.Substring(0, m.Index) + r + s.Substring(m.Index + m.Length);
            }
            return s;
        }

        const RegexOptions I = RegexOptions.IgnoreCase | RegexOptions.CultureInvariant;
        static readonly Regex rxN = new Regex(@"(?<![\w\u0002\u0001])N(?=')", I);
        static readonly Regex rxLiteral = new Regex("'\u0001*'", I);
        static readonly Regex rxDbo = new Regex(@"(?<![\w\u0002\.])(dbo|\[\u0002{3}\])\s*\.\s*(?=[\w\[])", I);
        static readonly Regex rxCatalog = new Regex(@"\b(information_schema|sys)\s*\.\s*(\w+)\b|\bsysobjects\b", I);
        static readonly Regex rxTop = new Regex(@"\bSELECT\s+(DISTINCT\s+)?TOP\s*(\(\s*(\d+)\s*\)|(\d+))(\s+PERCENT)?\s*", I);
        static readonly Regex rxCastText = new Regex(@"\bAS\s+n?(var)?char\s*(\(\s*(max|\d+)\s*\))?(?=\s*\))", I);
        static readonly Regex rxIdentity = new Regex(@"@@IDENTITY\b|\bSCOPE_IDENTITY\s*\(\s*\)", I);
        static readonly Regex rxBool = new Regex(@"([\w\u0002\[\]\.]+)(\s*(?:=|<>|!=)\s*)'(\u0001{4,5})'", I);
        static readonly Regex rxIsNull = new Regex(@"\bISNULL\s*\(", I);
        static readonly Regex rxLen = new Regex(@"\bLEN\s*\(", I);
        static readonly Regex rxNoLock = new Regex(@"\bWITH\s*\(\s*NOLOCK\s*\)", I);
        static readonly Regex rxOutput = new Regex(@"\bOUTPUT\s+(inserted|deleted)\.\*(\s*,\s*(inserted|deleted)\.\*)*", I);
        static readonly Regex rxDatabase = new Regex(@"(?<![\w\u0002\.])(\w+|\[\u0002+\])\s*\.\s*(dbo|\[\u0002{3}\])\s*\.\s*(?=[\w\[])", I);
        static readonly Regex rxFkeys = new Regex(@"^\s*EXEC(UTE)?\s+(sys\s*\.\s*)?sp_fkeys\s+([\w\u0002\[\]]+)\s*$", I);
        static readonly Regex rxNumberWord = new Regex(@"(?<![\w\u0001\u0002\.])\d+(?=(ORDER|AND|OR|GROUP|UNION|EXCEPT|INTERSECT|WHERE|FROM)\b)", I);
        static readonly Regex rxSelectAt = new Regex(@"\G\s*SELECT\b", I), rxCompoundAt = new Regex(@"\G\s*(UNION|EXCEPT|INTERSECT)\b", I);
        static readonly Regex rxJoinedDml = new Regex(@"^\s*(UPDATE\s+(?<t>[\w\u0002\[\]]+)\s+SET\s|DELETE\s+(FROM\s+)?(?<t>[\w\u0002\[\]]+)\s+(?<from>FROM)\s)", I);

        /// <param name="database">The schema name under which another database of the server is
        /// reached (a three-part name db.dbo.table becomes schema.table); null leaves such names.</param>
        public static string Translate(string sql, ICollection<string> bitColumns, out bool catalog, Func<string, string> database = null)
        {
            string s = sql;
            s = Rewrite(s, rxN, (m, o) => "");
            s = Rewrite(s, rxLiteral, (m, o) =>
            {
                string d = Engine.CanonicalDateOrNull(o.Substring(1, o.Length - 2));
                return d == null ? null : "'" + d + "'";
            });
            // SQL Server reads "testID=1order by" as 1 followed by ORDER; SQLite's tokenizer does not
            s = Rewrite(s, rxNumberWord, (m, o) => o + " ");
            if (database != null)
                s = Rewrite(s, rxDatabase, (m, o) => Regex.IsMatch(o.Substring(m.Groups[2].Index - m.Index), @"^\[?dbo\]?", I)
                    ? database(o.Substring(0, m.Groups[1].Length).Trim('[', ']')) + "." : null);
            s = Rewrite(s, rxDbo, (m, o) => Regex.IsMatch(o, @"^\[?dbo\]?\s*\.\s*$", I) ? "" : null);
            bool cat = false;
            // the foreign keys that point at a table, from the catalog
            s = Rewrite(s, rxFkeys, (m, o) =>
            {
                cat = true;
                string table = o.Substring(m.Groups[3].Index - m.Index, m.Groups[3].Length).Trim('[', ']');
                return "SELECT * FROM temp.__sp_fkeys WHERE PKTABLE_NAME = '" + table.Replace("'", "''") + "'";
            });
            s = Rewrite(s, rxCatalog, (m, o) =>
            {
                cat = true;
                if (m.Groups[1].Success)
                    return "temp.__" + (m.Groups[1].Value.Equals("sys", StringComparison.OrdinalIgnoreCase) ? "sys_" : "is_") + m.Groups[2].Value.ToLowerInvariant();
                return "temp.__sysobjects";
            });
            catalog = cat;
            s = TopToLimit(s);
            s = SelectAliases(s);
            s = CompoundOperands(s);
            s = Rewrite(s, rxCastText, (m, o) => "AS TEXT");
            s = Rewrite(s, rxIdentity, (m, o) => "last_insert_rowid()");
            if (bitColumns != null)
                s = Rewrite(s, rxBool, (m, o) =>
                {
                    string id = o.Substring(0, m.Groups[1].Length);
                    string op = o.Substring(m.Groups[2].Index - m.Index, m.Groups[2].Length);
                    string lit = o.Substring(m.Groups[3].Index - m.Index, m.Groups[3].Length);
                    int dot = id.LastIndexOf('.');
                    string col = (dot >= 0 ? id.Substring(dot + 1) : id).Trim('[', ']');
                    if (!bitColumns.Contains(col)) return null;
                    if (lit.Equals("True", StringComparison.OrdinalIgnoreCase)) return id + op + "1";
                    if (lit.Equals("False", StringComparison.OrdinalIgnoreCase)) return id + op + "0";
                    return null;
                });
            s = Rewrite(s, rxIsNull, (m, o) => "IFNULL(");
            s = Rewrite(s, rxLen, (m, o) => "LENGTH(");
            s = Rewrite(s, rxNoLock, (m, o) => "");
            bool returning = false;
            // Unlike SQL Server, where OUTPUT deleted.* on an UPDATE returns the row values from
            // before the change, the RETURNING * appended below returns the rows as they stand
            // after the change.
            s = Rewrite(s, rxOutput, (m, o) => { returning = true; return ""; });
            s = JoinedDml(s);
            if (returning) s = s.TrimEnd() + " RETURNING *";
            return s;
        }

        /// <summary>Index of the first word at parenthesis depth 0 from start on, or -1.</summary>
        static int TopLevelWord(string mask, int start, string word)
        {
            int depth = 0;
            for (int i = start; i < mask.Length; i++)
            {
                char c = mask[i];
                if (c == '(') depth++;
                else if (c == ')') depth--;
                else if (depth == 0 && string.Compare(mask, i, word, 0, word.Length, StringComparison.OrdinalIgnoreCase) == 0
                         && (i == 0 || !char.IsLetterOrDigit(mask[i - 1]) && mask[i - 1] != '_')
                         && (i + word.Length == mask.Length || !char.IsLetterOrDigit(mask[i + word.Length]) && mask[i + word.Length] != '_'))
                    return i;
            }
            return -1;
        }

        /// <summary>
        /// T-SQL's "alias = expression" in a statement's select list becomes "expression AS alias", and a
        /// qualified column "t.name" is named "AS name": T-SQL's ORDER BY finds select-list names first.
        /// </summary>
        static string SelectAliases(string s)
        {
            string mask = Mask(s);
            Match head = Regex.Match(mask, @"^\s*SELECT\s+(DISTINCT\s+)?", I);
            if (!head.Success) return s;
            int from = TopLevelWord(mask, head.Length, "FROM");
            int end = from < 0 ? mask.Length : from, depth = 0, itemStart = head.Length;
            var items = new List<int>();
            for (int i = head.Length; i <= end; i++)
            {
                if (i == end || (mask[i] == ',' && depth == 0)) { items.Add(itemStart); items.Add(i); itemStart = i + 1; }
                else if (mask[i] == '(') depth++;
                else if (mask[i] == ')') depth--;
            }
            for (int k = items.Count - 2; k >= 0; k -= 2)
            {
                string item = s.Substring(items[k], items[k + 1] - items[k]);
                string itemMask = Mask(item);
                Match a = Regex.Match(itemMask, @"^(\s*)(\w+)\s*=(?![=<>])\s*(.*?)(\s*)$", I | RegexOptions.Singleline);
                Match q = Regex.Match(itemMask, @"^\s*([\w\u0002\[\]]+\s*\.\s*)+(?<n>\w+|\[\u0002+\])(?<w>\s*)$", I);
                string rewritten = a.Success ? a.Groups[1].Value + item.Substring(a.Groups[3].Index, a.Groups[3].Length) + " AS " + a.Groups[2].Value + a.Groups[4].Value
                                 : q.Success ? item.TrimEnd() + " AS " + item.Substring(q.Groups["n"].Index, q.Groups["n"].Length) + q.Groups["w"].Value : null;
                if (rewritten != null) s = s.Substring(0, items[k]) + rewritten + s.Substring(items[k + 1]);
            }
            return s;
        }

        /// <summary>
        /// SQLite takes no parentheses round a member of UNION, EXCEPT or INTERSECT: "( q1 ) EXCEPT ( q2 )"
        /// becomes "SELECT * FROM ( q1 ) EXCEPT SELECT * FROM ( q2 )".
        /// </summary>
        static string CompoundOperands(string s)
        {
            string mask = Mask(s);
            var at = new List<int>();
            for (int i = 0; i < mask.Length; i++)
            {
                if (mask[i] != '(' || !rxSelectAt.IsMatch(mask, i + 1)) continue;
                int depth = 0, close = -1;
                for (int j = i; j < mask.Length && close < 0; j++)
                    if (mask[j] == '(') depth++;
                    else if (mask[j] == ')' && --depth == 0) close = j;
                if (Regex.IsMatch(mask.Substring(0, i), @"\b(UNION(\s+ALL)?|EXCEPT|INTERSECT)\s*$", I) ||
                    close > 0 && rxCompoundAt.IsMatch(mask, close + 1))
                    at.Add(i);
            }
            for (int k = at.Count - 1; k >= 0; k--) s = s.Insert(at[k], "SELECT * FROM ");
            return s;
        }

        /// <summary>
        /// T-SQL's joined UPDATE t SET ... FROM joins WHERE ... and DELETE t FROM joins ... change the rows of t
        /// the joins select: "... WHERE rowid IN (SELECT t.rowid FROM joins WHERE ...)".
        /// </summary>
        static string JoinedDml(string s)
        {
            string mask = Mask(s);
            Match m = rxJoinedDml.Match(mask);
            if (!m.Success) return s;
            string target = s.Substring(m.Groups["t"].Index, m.Groups["t"].Length);
            int from = m.Groups["from"].Success ? m.Groups["from"].Index : TopLevelWord(mask, m.Length, "FROM");
            if (from < 0) return s;
            string head = m.Groups["from"].Success ? "DELETE FROM " + target : s.Substring(0, from).TrimEnd();
            return head + " WHERE rowid IN (SELECT " + target + ".rowid " + s.Substring(from) + ")";
        }

        static string TopToLimit(string s)
        {
            while (true)
            {
                string mask = Mask(s);
                Match m = rxTop.Match(mask);
                if (!m.Success) return s;
                string n = m.Groups[3].Success ? m.Groups[3].Value : m.Groups[4].Value;
                int depth = 0, end = mask.Length;
                for (int i = m.Index + m.Length; i < mask.Length; i++)
                {
                    char c = mask[i];
                    if (c == '(') depth++;
                    else if (c == ')') { if (depth == 0) { end = i; break; } depth--; }
                    else if (c == ';' && depth == 0) { end = i; break; }
                }
                // TOP n PERCENT is matched, but PERCENT is dropped, so TOP 10 PERCENT becomes
                // LIMIT 10 and yields ten rows, where SQL Server returns ten percent of the rows.
                string head = "SELECT " + (m.Groups[1].Success ? "DISTINCT " : "");
                s = s.Substring(0, m.Index) + head + s.Substring(m.Index + m.Length, end - m.Index - m.Length).TrimEnd()
                    + " LIMIT " + n + s.Substring(end);
            }
        }
    }

    /// <summary>T-SQL schema script (CREATE TABLE / CREATE INDEX, GO-separated) to SQLite DDL.</summary>
    public static class SchemaTranslator
    {
        const RegexOptions I = RegexOptions.IgnoreCase | RegexOptions.Singleline;

        public static List<string> Translate(string script)
        {
            var result = new List<string>();
            var batches = Regex.Split(script, @"^\s*GO\s*$", RegexOptions.Multiline | RegexOptions.IgnoreCase);
            foreach (string batch in batches)
                foreach (string stmt in SqlText.SplitStatements(batch))
                {
                    string clean = StripComments(stmt).Trim();
                    if (clean.Length == 0) continue;
                    Match ct = Regex.Match(clean, @"^CREATE\s+TABLE\s+(?:\[?dbo\]?\s*\.\s*)?\[?(\w+)\]?\s*\((.*)\)(\s*ON\s+\[?PRIMARY\]?)?$", I);
                    if (ct.Success) { result.AddRange(CreateTable(ct.Groups[1].Value, ct.Groups[2].Value)); continue; }
                    Match ci = Regex.Match(clean, @"^CREATE\s+(UNIQUE\s+)?(?:(?:NON)?CLUSTERED\s+)?INDEX\s+\[?(\w+)\]?\s+ON\s+(?:\[?dbo\]?\s*\.\s*)?\[?(\w+)\]?\s*\(([^)]*)\)", I);
                    if (ci.Success)
                    {
                        // Anything after the index's column list, such as INCLUDE, a filtering
                        // WHERE or WITH options, is left out, whereas SQL Server applies it; a
                        // unique filtered index here therefore enforces uniqueness over every row.
                        result.Add("CREATE " + ci.Groups[1].Value + "INDEX [" + ci.Groups[2].Value + "] ON [" + ci.Groups[3].Value + "] (" + ci.Groups[4].Value + ")");
                        continue;
                    }
                    bool unused;
                    result.Add(SqlText.Translate(clean, null, out unused));
                }
            return result;
        }

        static string StripComments(string s)
        {
            string mask = SqlText.Mask(s);
            var sb = new StringBuilder();
            for (int i = 0; i < s.Length; i++) if (!(mask[i] == ' ' && s[i] != ' ' && !char.IsWhiteSpace(s[i]))) sb.Append(s[i]); else sb.Append(' ');
            return sb.ToString();
        }

        static List<string> SplitTopLevel(string body)
        {
            string mask = SqlText.Mask(body);
            var parts = new List<string>();
            int depth = 0, start = 0;
            for (int i = 0; i < mask.Length; i++)
            {
                if (mask[i] == '(') depth++;
                else if (mask[i] == ')') depth--;
                else if (mask[i] == ',' && depth == 0) { parts.Add(body.Substring(start, i - start).Trim()); start = i + 1; }
            }
            parts.Add(body.Substring(start).Trim());
            return parts.Where(p => p.Length > 0).ToList();
        }

        static IEnumerable<string> CreateTable(string table, string body)
        {
            var defs = new List<string>();
            var bits = new List<string>();
            string identityCol = null;
            var constraints = new List<string>();
            foreach (string item in SplitTopLevel(body))
            {
                if (Regex.IsMatch(item, @"^(CONSTRAINT|PRIMARY\s+KEY|FOREIGN\s+KEY|UNIQUE|CHECK)\b", I)) { constraints.Add(item); continue; }
                Match m = Regex.Match(item, @"^\[?(\w+)\]?\s+(\w+)(\s*\(\s*(max|\d+)(\s*,\s*\d+)?\s*\))?(.*)$", I);
                if (!m.Success) throw new FormatException("schema: cannot read column '" + item + "' of " + table);
                string name = m.Groups[1].Value, type = m.Groups[2].Value.ToLowerInvariant(), size = m.Groups[3].Value, rest = m.Groups[6].Value;
                // The seed and increment of IDENTITY(seed, increment) are not carried over, so the
                // numbers follow SQLite's own rowid counting, from 1 upward, where SQL Server
                // starts at the seed and steps by the increment.
                if (Regex.IsMatch(rest, @"\bIDENTITY\b", I))
                {
                    identityCol = name;
                    defs.Add("[" + name + "] INTEGER PRIMARY KEY AUTOINCREMENT");
                    continue;
                }
                bool max = Regex.IsMatch(size, @"max", I);
                string sqliteType;
                bool text = false;
                switch (type)
                {
                    case "varchar": case "nvarchar": case "char": case "nchar":
                        sqliteType = max || size.Length == 0 ? "text" : type + size.Trim(); text = true; break;
                    case "text": case "ntext": sqliteType = "text"; text = true; break;
                    case "varbinary": case "binary": case "image": sqliteType = "blob"; break;
                    default: sqliteType = type + size.Trim(); break;
                }
                if (type == "bit") bits.Add(name);
                rest = Regex.Replace(rest, @"\bCONSTRAINT\s+\[?\w+\]?\s*(?=DEFAULT)", "", I);
                rest = Regex.Replace(rest, @"\b(NON)?CLUSTERED\b", "", I);
                // SQL Server refuses text longer than the column; SQLite needs a check for it
                string check = text && sqliteType != "text" ? " CHECK (length([" + name + "]) <= " + Regex.Match(size, @"\d+").Value + ")" : "";
                defs.Add("[" + name + "] " + sqliteType + (text ? " COLLATE NOCASE" : "") + rest + check);
            }
            foreach (string c in constraints)
            {
                string x = Regex.Replace(c, @"\b(NON)?CLUSTERED\b", "", I);
                x = Regex.Replace(x, @"\b(ASC|DESC)\b", "", I);
                x = Regex.Replace(x, @"\[?dbo\]?\s*\.\s*", "", I);
                Match pk = Regex.Match(x, @"PRIMARY\s+KEY\s*\(\s*\[?(\w+)\]?\s*\)", I);
                if (pk.Success && identityCol != null && pk.Groups[1].Value.Equals(identityCol, StringComparison.OrdinalIgnoreCase)) continue;
                defs.Add(x);
            }
            yield return "CREATE TABLE [" + table + "] (\n  " + string.Join(",\n  ", defs) + "\n)";
            foreach (string b in bits)
            {
                // Only the texts 'true', '1', '-1' and 'yes' (ignoring case and surrounding
                // spaces) become 1, and any other text is stored as 0. SQL Server instead refuses
                // text it cannot convert to bit, for example 'yes'.
                string fix = "UPDATE [" + table + "] SET [" + b + "] = CASE WHEN lower(trim(NEW.[" + b + "])) IN ('true','1','-1','yes') THEN 1 ELSE 0 END WHERE rowid = NEW.rowid; END";
                yield return "CREATE TRIGGER [" + table + "_" + b + "_bit_insert] AFTER INSERT ON [" + table + "] WHEN typeof(NEW.[" + b + "]) = 'text' BEGIN " + fix;
                yield return "CREATE TRIGGER [" + table + "_" + b + "_bit_update] AFTER UPDATE OF [" + b + "] ON [" + table + "] WHEN typeof(NEW.[" + b + "]) = 'text' BEGIN " + fix;
            }
        }
    }
}
