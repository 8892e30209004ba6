// Stands in for the Jet/ACE OLE DB provider: Access DDL on the SQLite file. CREATE TABLE keeps the Access type
// names (a counter primary key becomes INTEGER PRIMARY KEY AUTOINCREMENT, text columns compare without case as
// Jet's do); ALTER TABLE changes SQLite cannot make in place (add a key or constraint, alter a column, add a
// NOT NULL column without default) rebuild the table with its rows and indexes.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Text;

namespace OleDbStandIn
{
    internal static class Ddl
    {
        sealed class ColDef
        {
            public string Name, Decl = "", Default, Collation, Extra = "";
            public bool NotNull, Auto, InlinePk;
        }

        sealed class Model
        {
            public string Name;
            public List<ColDef> Cols = new List<ColDef>();
            public List<string> Pk = new List<string>();
            public List<string> Constraints = new List<string>(); // FOREIGN KEY ..., UNIQUE (...)
        }

        static int NextSig(List<Tok> t, int i) { i++; while (i < t.Count && t[i].Kind == TK.Ws) i++; return i; }

        /// <summary>A table name at i, possibly owner-qualified ([dbo].[T]); i is left on its last part.</summary>
        static string ReadName(List<Tok> t, ref int i)
        {
            string name = t[i].Name;
            int dot = NextSig(t, i);
            while (dot < t.Count && t[dot].IsOp(".") && NextSig(t, dot) < t.Count)
            {
                i = NextSig(t, dot);
                name = t[i].Name;
                dot = NextSig(t, i);
            }
            return name;
        }

        static string Text(IEnumerable<Tok> toks) { return string.Concat(toks.Select(x => x.Text)).Trim(); }

        /// <summary>Splits the tokens between '(' at open and its matching ')' at top-level commas.</summary>
        static List<List<Tok>> SplitList(List<Tok> t, int open, out int close)
        {
            var items = new List<List<Tok>>();
            var cur = new List<Tok>();
            int depth = 0;
            close = t.Count;
            for (int i = open + 1; i < t.Count; i++)
            {
                if (t[i].IsOp("(")) depth++;
                if (t[i].IsOp(")"))
                {
                    if (depth == 0) { close = i; break; }
                    depth--;
                }
                if (depth == 0 && t[i].IsOp(",")) { items.Add(cur); cur = new List<Tok>(); continue; }
                cur.Add(t[i]);
            }
            if (cur.Any(x => x.Kind != TK.Ws)) items.Add(cur);
            return items;
        }

        static List<Tok> Sig(List<Tok> item) { return item.Where(x => x.Kind != TK.Ws).ToList(); }

        static List<string> NameList(List<Tok> t, int open)
        {
            int close;
            return SplitList(t, open, out close).Select(it => Sig(it)[0].Name).ToList();
        }

        static bool IsConstraint(List<Tok> s)
        {
            return s.Count > 0 && (s[0].Is("constraint") || s[0].Is("primary") || s[0].Is("foreign") || s[0].Is("unique") || s[0].Is("check"));
        }

        static bool IsTextDecl(string decl)
        {
            int size;
            return AccessTypes.FromDecl(decl).Type == typeof(string) && AccessTypes.BaseName(decl, out size) != "";
        }

        /// <summary>Parses a column definition: name type[(n[,m])] [NOT NULL] [DEFAULT v] [PRIMARY KEY] ...</summary>
        static ColDef ParseColumn(List<Tok> item)
        {
            var s = Sig(item);
            var c = new ColDef { Name = s[0].Name };
            int i = 1;
            if (i < s.Count && s[i].Kind == TK.Word && !s[i].Is("not") && !s[i].Is("null") && !s[i].Is("default") && !s[i].Is("primary") && !s[i].Is("constraint"))
            {
                string type = s[i].Text;
                i++;
                // two-word type names: "double precision", "char varying"
                if (i < s.Count && (s[i].Is("precision") || s[i].Is("varying"))) { type += "_" + s[i].Text; i++; }
                if (i < s.Count && s[i].IsOp("("))
                {
                    var sb = new StringBuilder("(");
                    i++;
                    while (i < s.Count && !s[i].IsOp(")")) { sb.Append(s[i].Text); i++; }
                    sb.Append(")");
                    i++;
                    type += sb.ToString();
                }
                int size;
                string bn = AccessTypes.BaseName(type, out size);
                if (bn == "counter" || bn == "autoincrement" || bn == "identity") c.Auto = true;
                // SQLite gives a column its storage affinity from the type name: Access text types whose names
                // lack TEXT/CHAR are written with names that keep text as text ("1.50" stays "1.50").
                if (bn == "memo" || bn == "note" || bn == "longchar" || bn == "hyperlink") type = "longtext";
                else if (type.EndsWith("(max)", StringComparison.OrdinalIgnoreCase))   // T-SQL varchar(max) / varbinary(max)
                    type = AccessTypes.FromDecl(bn).Type == typeof(byte[]) ? "oleobject" : "longtext";
                else if (bn == "string" || bn == "alphanumeric") type = "text" + type.Substring(bn.Length);
                c.Decl = type;
            }
            var extra = new List<string>();
            while (i < s.Count)
            {
                if (s[i].Is("not") && i + 1 < s.Count && s[i + 1].Is("null")) { c.NotNull = true; i += 2; continue; }
                if (s[i].Is("null")) { i++; continue; }
                if (s[i].Is("default") && i + 1 < s.Count)
                {
                    i++;
                    var d = new List<Tok>();
                    if (s[i].IsOp("("))
                    {
                        int depth = 0;
                        do
                        {
                            if (s[i].IsOp("(")) depth++;
                            if (s[i].IsOp(")")) depth--;
                            d.Add(s[i]); i++;
                        } while (i < s.Count && depth > 0);
                    }
                    else
                    {
                        if (s[i].IsOp("-") && i + 1 < s.Count) { d.Add(s[i]); i++; }
                        d.Add(s[i]); i++;
                        if (i < s.Count && s[i].IsOp("("))   // function call, e.g. Now()
                        {
                            int depth = 0;
                            do
                            {
                                if (s[i].IsOp("(")) depth++;
                                if (s[i].IsOp(")")) depth--;
                                d.Add(s[i]); i++;
                            } while (i < s.Count && depth > 0);
                        }
                    }
                    string dv = string.Concat(d.Select(x => x.Text));
                    if (string.Equals(dv, "true", StringComparison.OrdinalIgnoreCase) || string.Equals(dv, "yes", StringComparison.OrdinalIgnoreCase)) dv = "-1";
                    else if (string.Equals(dv, "false", StringComparison.OrdinalIgnoreCase) || string.Equals(dv, "no", StringComparison.OrdinalIgnoreCase)) dv = "0";
                    else if (d.Count > 1 || d[0].Kind == TK.Word) dv = "(" + AccessSql.Translate(d).Sql + ")";
                    c.Default = dv;
                    continue;
                }
                if (s[i].Is("constraint") && i + 1 < s.Count) { i += 2; continue; }
                if (s[i].Is("primary") && i + 1 < s.Count && s[i + 1].Is("key")) { c.InlinePk = true; i += 2; continue; }
                if (s[i].Is("clustered") || s[i].Is("nonclustered")) { i++; continue; }
                if (s[i].Is("with") && i + 1 < s.Count && (s[i + 1].Is("compression") || s[i + 1].Is("comp"))) { i += 2; continue; }
                if (s[i].Is("identity"))
                {
                    c.Auto = true; i++;
                    if (i < s.Count && s[i].IsOp("(")) { while (i < s.Count && !s[i].IsOp(")")) i++; i++; }
                    continue;
                }
                if (s[i].Is("collate") && i + 1 < s.Count) { c.Collation = s[i + 1].Text; i += 2; continue; }
                extra.Add(s[i].Text);
                i++;
            }
            c.Extra = string.Join(" ", extra);
            if (c.Decl.Length == 0) c.Decl = "longtext";
            return c;
        }

        /// <summary>A table constraint: PRIMARY KEY goes to the model's key, others are kept as SQLite text.</summary>
        static void AddConstraint(Model m, List<Tok> item)
        {
            var s = Sig(item);
            int i = 0;
            if (s[0].Is("constraint")) i = 2;
            if (i < s.Count && s[i].Is("primary"))
            {
                int open = s.FindIndex(i, x => x.IsOp("("));
                m.Pk = NameList(s, open);
                return;
            }
            var rest = s.Skip(i).Where(x => !x.Is("clustered") && !x.Is("nonclustered")).ToList();
            m.Constraints.Add(string.Join(" ", rest.Select(x => x.Text)).Replace("( ", "(").Replace(" )", ")").Replace(" ,", ","));
        }

        static string Emit(Model m, string name)
        {
            var defs = new List<string>();
            var pk = m.Pk.ToList();
            foreach (var c in m.Cols) if (c.InlinePk && !pk.Contains(c.Name, StringComparer.OrdinalIgnoreCase)) pk.Add(c.Name);
            var autos = m.Cols.Where(c => c.Auto).ToList();
            ColDef rowidCol = null;
            // A counter becomes SQLite's AUTOINCREMENT rowid key only when it is the table's one
            // counter and the key is either empty or that column alone. Otherwise it is written as
            // plain INTEGER and gets no numbers of its own, whereas Jet numbers an AutoNumber
            // column whether or not it is the key.
            if (autos.Count == 1 && (pk.Count == 0 || (pk.Count == 1 && string.Equals(pk[0], autos[0].Name, StringComparison.OrdinalIgnoreCase))))
                rowidCol = autos[0];
            foreach (var c in m.Cols)
            {
                string d;
                // Any seed and step given as COUNTER(seed, step) or IDENTITY(seed, step) go unused
                // here, so numbering starts at 1 and rises by 1. Jet starts at the seed and adds
                // the step.
                if (c == rowidCol) d = Engine.Q(c.Name) + " INTEGER PRIMARY KEY AUTOINCREMENT";
                else
                {
                    d = Engine.Q(c.Name) + " " + (c.Auto ? "INTEGER" : c.Decl);
                    if (c.NotNull) d += " NOT NULL";
                    if (c.Default != null) d += " DEFAULT " + c.Default;
                    if (c.Extra.Length > 0) d += " " + c.Extra;
                    // SQLite's NOCASE folds only ASCII letters, so 'Ä' and 'ä' still compare as
                    // different here. Jet's text comparisons ignore case beyond ASCII as well.
                    string coll = c.Collation ?? (IsTextDecl(c.Decl) && !c.Auto ? "NOCASE" : null);
                    if (coll != null && !string.Equals(coll, "BINARY", StringComparison.OrdinalIgnoreCase)) d += " COLLATE " + coll;
                }
                defs.Add(d);
            }
            if (rowidCol == null && pk.Count > 0) defs.Add("PRIMARY KEY (" + string.Join(", ", pk.Select(Engine.Q)) + ")");
            defs.AddRange(m.Constraints);
            return "CREATE TABLE " + Engine.Q(name) + " (" + string.Join(", ", defs) + ")";
        }

        public static ResultSet CreateTable(Engine engine, List<Tok> t, int tableKw)
        {
            engine.SchemaChanged();
            int n = NextSig(t, tableKw);
            var m = new Model { Name = ReadName(t, ref n) };
            int open = NextSig(t, n);
            if (open >= t.Count || !t[open].IsOp("(")) throw new SqliteException("Syntax error in CREATE TABLE statement.");
            int close;
            foreach (var item in SplitList(t, open, out close))
            {
                var s = Sig(item);
                if (s.Count == 0) continue;
                if (IsConstraint(s)) AddConstraint(m, item);
                else m.Cols.Add(ParseColumn(item));
            }
            if (engine.Tables().Any(x => string.Equals(x[0], m.Name, StringComparison.OrdinalIgnoreCase)))
                throw new SqliteException("Table '" + m.Name + "' already exists.");
            return engine.Execute(Emit(m, m.Name), null, false);
        }

        public static ResultSet CreateOther(Engine engine, List<Tok> t)
        {
            // CREATE [UNIQUE] INDEX i ON t (cols) [WITH PRIMARY | DISALLOW NULL | IGNORE NULL]
            int with = t.FindIndex(x => x.Is("with"));
            bool primary = false;
            if (with >= 0 && t.Skip(with).Any(x => x.Is("primary"))) primary = true;
            // WITH DISALLOW NULL and WITH IGNORE NULL are cut off with the rest of the WITH
            // clause, so the index here accepts nulls and indexes them. Jet rejects nulls under
            // DISALLOW NULL and leaves null keys out of the index under IGNORE NULL.
            var toks = with >= 0 ? t.Take(with).ToList() : t;
            if (primary)
            {
                int on = toks.FindIndex(x => x.Is("on"));
                int tn = NextSig(toks, on);
                int open = NextSig(toks, tn);
                var cols = NameList(toks, open);
                Rebuild(engine, toks[tn].Name, m => m.Pk = cols);
                return new ResultSet { RecordsAffected = 0 };
            }
            var tr = AccessSql.Translate(toks);
            return engine.Execute(tr.Sql, null, false);
        }

        public static ResultSet Drop(Engine engine, List<Tok> t, int f)
        {
            engine.SchemaChanged();
            int a = NextSig(t, f);
            if (a < t.Count && t[a].Is("index"))
            {
                int name = NextSig(t, a);
                // The ON table part of Jet's DROP INDEX name ON table is not read. SQLite index
                // names must be unique in the whole database, whereas Jet's need be unique only
                // within their table.
                return engine.Execute("DROP INDEX " + Engine.Q(t[name].Name), null, false);
            }
            if (a < t.Count && t[a].Is("table"))
            {
                int name = NextSig(t, a);
                return engine.Execute("DROP TABLE " + Engine.Q(ReadName(t, ref name)), null, false);
            }
            var tr = AccessSql.Translate(t);
            return engine.Execute(tr.Sql, null, false);
        }

        public static ResultSet AlterTable(Engine engine, List<Tok> t, int f)
        {
            engine.SchemaChanged();
            int a = NextSig(t, f);
            if (a >= t.Count || !t[a].Is("table")) throw new SqliteException("Syntax error in ALTER TABLE statement.");
            int n = NextSig(t, a);
            string table = ReadName(t, ref n);
            if (!engine.Tables().Any(x => string.Equals(x[0], table, StringComparison.OrdinalIgnoreCase)))
                throw new SqliteException("Cannot find table or constraint '" + table + "'.");
            int act = NextSig(t, n);
            if (act >= t.Count) throw new SqliteException("Syntax error in ALTER TABLE statement.");
            var rest = t.Skip(NextSig(t, act)).ToList();
            var s = Sig(rest);
            if (t[act].Is("add"))
            {
                if (s.Count > 0 && s[0].Is("column")) { rest = rest.Skip(rest.FindIndex(x => x.Is("column")) + 1).ToList(); s = Sig(rest); }
                if (IsConstraint(s))
                {
                    Rebuild(engine, table, m => AddConstraint(m, rest));
                    return new ResultSet { RecordsAffected = 0 };
                }
                var col = ParseColumn(rest);
                var existing = engine.TableInfo(table);
                if (existing.Any(c => string.Equals(c.Name, col.Name, StringComparison.OrdinalIgnoreCase)))
                    throw new SqliteException("Field '" + col.Name + "' already exists in table '" + table + "'.");
                // Jet adds a NOT NULL column to a table that has rows without checking those rows.
                if (col.NotNull && col.Default == null &&
                    Convert.ToInt64(engine.Execute("SELECT count(*) FROM " + Engine.Q(table), null, false).Rows[0][0]) > 0)
                    col.NotNull = false;
                if ((col.NotNull && col.Default == null) || col.Auto || col.InlinePk || col.Extra.IndexOf("unique", StringComparison.OrdinalIgnoreCase) >= 0)
                {
                    Rebuild(engine, table, m => m.Cols.Add(col));
                    return new ResultSet { RecordsAffected = 0 };
                }
                var m1 = new Model();
                m1.Cols.Add(col);
                string def = Emit(m1, "x");
                def = def.Substring(def.IndexOf('(') + 1);
                def = def.Substring(0, def.Length - 1);
                return engine.Execute("ALTER TABLE " + Engine.Q(table) + " ADD COLUMN " + def, null, false);
            }
            if (t[act].Is("alter"))
            {
                if (s.Count > 0 && s[0].Is("column")) { rest = rest.Skip(rest.FindIndex(x => x.Is("column")) + 1).ToList(); }
                var col = ParseColumn(rest);
                Rebuild(engine, table, m =>
                {
                    int i = m.Cols.FindIndex(c => string.Equals(c.Name, col.Name, StringComparison.OrdinalIgnoreCase));
                    if (i < 0) throw new SqliteException("Field '" + col.Name + "' does not exist in table '" + table + "'.");
                    col.Name = m.Cols[i].Name;
                    m.Cols[i] = col;
                });
                return new ResultSet { RecordsAffected = 0 };
            }
            if (t[act].Is("drop"))
            {
                if (s.Count > 0 && s[0].Is("constraint"))
                {
                    // Constraint names are not kept in the file; a dropped key constraint drops the primary key.
                    string cname = s[1].Name;
                    // Jet drops the constraint of the given name, whatever its kind. Here only a
                    // name containing "primary" or starting with PK has any effect, and that
                    // effect is to clear the primary key. Every other name, foreign keys and
                    // unique constraints included, is ignored without an error.
                    if (cname.IndexOf("primary", StringComparison.OrdinalIgnoreCase) >= 0 || cname.StartsWith("PK", StringComparison.OrdinalIgnoreCase))
                        Rebuild(engine, table, m => { m.Pk.Clear(); foreach (var c in m.Cols) { c.InlinePk = false; } });
                    return new ResultSet { RecordsAffected = 0 };
                }
                string colName = (s.Count > 0 && s[0].Is("column") ? s[1] : s[0]).Name;
                Rebuild(engine, table, m =>
                {
                    int i = m.Cols.FindIndex(c => string.Equals(c.Name, colName, StringComparison.OrdinalIgnoreCase));
                    if (i < 0) throw new SqliteException("Field '" + colName + "' does not exist in table '" + table + "'.");
                    m.Cols.RemoveAt(i);
                    m.Pk.RemoveAll(p => string.Equals(p, colName, StringComparison.OrdinalIgnoreCase));
                });
                return new ResultSet { RecordsAffected = 0 };
            }
            throw new SqliteException("Syntax error in ALTER TABLE statement.");
        }

        /// <summary>Re-creates a table from its current definition changed by edit, keeping rows and indexes.</summary>
        static void Rebuild(Engine engine, string table, Action<Model> edit)
        {
            string real = engine.Tables().First(x => string.Equals(x[0], table, StringComparison.OrdinalIgnoreCase))[0];
            var m = new Model { Name = real };
            var info = engine.TableInfo(real);
            foreach (var c in info)
            {
                m.Cols.Add(new ColDef
                {
                    Name = c.Name,
                    Decl = c.DeclType.Length > 0 ? c.DeclType : "longtext",
                    NotNull = c.NotNull && c.PkIndex == 0,
                    Default = c.Default,
                    Collation = c.Collation,
                    Auto = c.AutoIncrement,
                });
            }
            m.Pk = info.Where(c => c.PkIndex > 0).OrderBy(c => c.PkIndex).Select(c => c.Name).ToList();
            // foreign keys
            var fks = engine.Execute("PRAGMA foreign_key_list(" + Engine.Q(real) + ")", null, false);
            foreach (var g in fks.Rows.GroupBy(r => Convert.ToInt32(r[0])))
            {
                var rows = g.OrderBy(r => Convert.ToInt32(r[1])).ToList();
                m.Constraints.Add("FOREIGN KEY (" + string.Join(", ", rows.Select(r => Engine.Q((string)r[3]))) + ") REFERENCES " + Engine.Q((string)rows[0][2]) +
                    " (" + string.Join(", ", rows.Select(r => r[4] is DBNull ? "" : Engine.Q((string)r[4]))) + ")");
            }
            // unique constraints (auto indexes)
            var idx = engine.Execute("PRAGMA index_list(" + Engine.Q(real) + ")", null, false);
            foreach (var r in idx.Rows)
            {
                if ((string)r[3] != "u") continue;
                var cols = engine.Execute("PRAGMA index_info(" + Engine.Q((string)r[1]) + ")", null, false);
                m.Constraints.Add("UNIQUE (" + string.Join(", ", cols.Rows.Select(x => Engine.Q((string)x[2]))) + ")");
            }
            var indexSql = engine.Execute("SELECT sql FROM sqlite_master WHERE type='index' AND tbl_name=? AND sql IS NOT NULL", new object[] { real }, false)
                .Rows.Select(r => (string)r[0]).ToList();
            var oldCols = m.Cols.Select(c => c.Name).ToList();
            edit(m);
            var keep = m.Cols.Select(c => c.Name).Where(c => oldCols.Contains(c, StringComparer.OrdinalIgnoreCase)).ToList();
            string tmp = real + "__rebuild";
            engine.Execute("SAVEPOINT rebuild", null, false);
            try
            {
                engine.Execute(Emit(m, tmp), null, false);
                string cl = string.Join(", ", keep.Select(Engine.Q));
                engine.Execute("INSERT INTO " + Engine.Q(tmp) + " (" + cl + ") SELECT " + cl + " FROM " + Engine.Q(real), null, false);
                engine.Execute("DROP TABLE " + Engine.Q(real), null, false);
                engine.Execute("ALTER TABLE " + Engine.Q(tmp) + " RENAME TO " + Engine.Q(real), null, false);
                foreach (var sql in indexSql) { try { engine.Execute(sql, null, false); } catch (SqliteException) { } }
                engine.Execute("RELEASE rebuild", null, false);
            }
            catch
            {
                engine.Execute("ROLLBACK TO rebuild", null, false);
                engine.Execute("RELEASE rebuild", null, false);
                throw;
            }
        }
    }
}
