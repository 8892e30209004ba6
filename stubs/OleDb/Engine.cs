// Stands in for the Jet/ACE OLE DB provider and ADOX/ADODB: one open SQLite database file (the .mdb path),
// statements run on it, results read into memory with Access (Jet) column types.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;

namespace OleDbStandIn
{
    /// <summary>
    /// Runs Access SQL on a SQLite file through the sqlite3 C API instead of the Jet engine.
    /// Execute prepares the statements one after another, binds the arguments by position across
    /// all of them, and reads every row into memory. Shape then gives the columns Access types and
    /// table metadata. KeepWholeKeys and QualifyDuplicates adjust the key flags and column names
    /// the way the Jet provider reports them. The Date, Text and Bool column sets are cached until
    /// SchemaChanged clears them.
    /// </summary>
    internal sealed class ResultColumn
    {
        public string Name, DeclType, Table, Origin, Database;
        public Type DataType;
        public int ProviderType, Size;
        public bool IsKey, IsAutoIncrement, AllowDBNull = true, IsLong;
    }

    internal sealed class ResultSet
    {
        public List<ResultColumn> Columns = new List<ResultColumn>();
        public List<object[]> Rows = new List<object[]>();
        public int RecordsAffected = -1;
    }

    internal sealed class SqliteException : Exception
    {
        public SqliteException(string message) : base(message) { }
    }

    internal sealed class Engine : IDisposable
    {
        IntPtr db;
        public string Path { get; private set; }
        readonly List<Native.FuncCallback> keep = new List<Native.FuncCallback>();

        public Engine(string path, bool create)
        {
            Path = path;
            int flags = Native.OPEN_READWRITE | Native.OPEN_FULLMUTEX | (create ? Native.OPEN_CREATE : 0);
            int rc = Native.sqlite3_open_v2(Native.Utf8z(path), out db, flags, IntPtr.Zero);
            if (rc != Native.SQLITE_OK)
            {
                string msg = db != IntPtr.Zero ? Native.Str(Native.sqlite3_errmsg(db)) : "cannot open";
                if (db != IntPtr.Zero) Native.sqlite3_close_v2(db);
                db = IntPtr.Zero;
                throw new SqliteException(msg);
            }
            try
            {
                Native.sqlite3_busy_timeout(db, 10000);
                // Jet writes lazily; without a sync per statement the file is still safe if the program stops.
                Execute("PRAGMA synchronous = OFF", null, false);
                JetFunctions.Register(this);
                // A file that is not a SQLite database (e.g. a real Jet file) fails here.
                Execute("SELECT count(*) FROM sqlite_master", null, false);
                Links.Attach(this);
            }
            catch
            {
                Dispose();
                throw;
            }
        }

        internal IntPtr Handle { get { return db; } }

        HashSet<string> dateColumns;

        /// <summary>Names of the date/time columns of every table (for canonical date text in SQL literals).</summary>
        internal HashSet<string> DateColumns
        {
            get
            {
                if (dateColumns == null)
                {
                    var set = new HashSet<string>(StringComparer.OrdinalIgnoreCase);
                    foreach (var t in Tables())
                    {
                        if (t[1] == "link") continue;
                        foreach (var c in TableInfo(t[0]))
                            if (AccessTypes.FromDecl(c.DeclType).Type == typeof(DateTime)) set.Add(c.Name);
                    }
                    dateColumns = set;
                }
                return dateColumns;
            }
        }

        HashSet<string> textColumns;

        /// <summary>Names of the columns that are text in every table that has them (for Jet's + on text).</summary>
        internal HashSet<string> TextColumns
        {
            get
            {
                if (textColumns == null)
                {
                    var text = new HashSet<string>(StringComparer.OrdinalIgnoreCase);
                    var other = new HashSet<string>(StringComparer.OrdinalIgnoreCase);
                    foreach (var t in Tables())
                    {
                        if (t[1] == "link") continue;
                        foreach (var c in TableInfo(t[0]))
                            (AccessTypes.FromDecl(c.DeclType).Type == typeof(string) ? text : other).Add(c.Name);
                    }
                    text.ExceptWith(other);
                    textColumns = text;
                }
                return textColumns;
            }
        }

        HashSet<string> boolColumns;

        /// <summary>Names of the Yes/No columns of every table.</summary>
        internal HashSet<string> BoolColumns
        {
            get
            {
                if (boolColumns == null)
                {
                    var set = new HashSet<string>(StringComparer.OrdinalIgnoreCase);
                    foreach (var t in Tables())
                    {
                        if (t[1] == "link") continue;
                        foreach (var c in TableInfo(t[0]))
                            if (AccessTypes.FromDecl(c.DeclType).Type == typeof(bool)) set.Add(c.Name);
                    }
                    boolColumns = set;
                }
                return boolColumns;
            }
        }

        internal void SchemaChanged() { dateColumns = null; textColumns = null; boolColumns = null; }

        internal void CreateFunction(string name, int nArg, Native.FuncCallback f)
        {
            keep.Add(f);
            Native.sqlite3_create_function_v2(db, Native.Utf8z(name), nArg, Native.SQLITE_UTF8, IntPtr.Zero, f, IntPtr.Zero, IntPtr.Zero, IntPtr.Zero);
        }

        string Err() { return Native.Str(Native.sqlite3_errmsg(db)); }

        /// <summary>Runs one statement (or several separated by ';'); the last result set is returned.</summary>
        public ResultSet Execute(string sql, IList<object> args, bool keyInfo, int tableRefs = 1)
        {
            if (db == IntPtr.Zero) throw new InvalidOperationException("The connection is closed.");
            byte[] all = Encoding.UTF8.GetBytes(sql);
            ResultSet last = null;
            int offset = 0;
            int argIndex = 0;
            int total = 0;
            bool anyDml = false;
            // Jet takes one statement per command and rejects text after it with "Characters found
            // after end of SQL statement." This stub runs every statement, sums the rows changed
            // by those that return no columns, and returns only the last result.
            while (offset < all.Length)
            {
                byte[] rest = new byte[all.Length - offset];
                Buffer.BlockCopy(all, offset, rest, 0, rest.Length);
                IntPtr stmt, tail;
                unsafe
                {
                    fixed (byte* p = rest)
                    {
                        int rc = Native.sqlite3_prepare_v2(db, (IntPtr)p, rest.Length, out stmt, out tail);
                        if (rc != Native.SQLITE_OK) throw new SqliteException(Err());
                        int used = tail == IntPtr.Zero ? rest.Length : (int)((byte*)tail - p);
                        offset += used;
                    }
                }
                if (stmt == IntPtr.Zero) continue; // whitespace / comment only
                try
                {
                    int n = Native.sqlite3_bind_parameter_count(stmt);
                    for (int i = 1; i <= n; i++)
                    {
                        // A placeholder with no matching argument is bound to NULL here, and
                        // arguments are numbered across all statements. Jet instead fails with "No
                        // value given for one or more required parameters."
                        object v = args != null && argIndex < args.Count ? args[argIndex] : null;
                        argIndex++;
                        Bind(stmt, i, v);
                    }
                    var rs = new ResultSet();
                    int cols = Native.sqlite3_column_count(stmt);
                    for (int i = 0; i < cols; i++)
                    {
                        var c = new ResultColumn
                        {
                            Name = Native.Str(Native.sqlite3_column_name(stmt, i)),
                            DeclType = Native.Str(Native.sqlite3_column_decltype(stmt, i)),
                            Table = Native.Str(Native.sqlite3_column_table_name(stmt, i)),
                            Origin = Native.Str(Native.sqlite3_column_origin_name(stmt, i)),
                            Database = Native.Str(Native.sqlite3_column_database_name(stmt, i)),
                        };
                        rs.Columns.Add(c);
                    }
                    var raw = new List<object[]>();
                    int before = Native.sqlite3_total_changes(db);
                    while (true)
                    {
                        int rc = Native.sqlite3_step(stmt);
                        if (rc == Native.SQLITE_DONE) break;
                        if (rc != Native.SQLITE_ROW) throw new SqliteException(Err());
                        var row = new object[cols];
                        for (int i = 0; i < cols; i++) row[i] = ReadRaw(stmt, i);
                        raw.Add(row);
                    }
                    if (cols == 0)
                    {
                        anyDml = true;
                        total += Native.sqlite3_total_changes(db) - before;
                    }
                    Shape(rs, raw, keyInfo);
                    if (keyInfo) KeepWholeKeys(rs, tableRefs);
                    // Over a join (outer joins give NULLs in NOT NULL columns) every column may be null.
                    if (tableRefs > 1) foreach (var c in rs.Columns) c.AllowDBNull = true;
                    QualifyDuplicates(rs);
                    last = rs;
                }
                finally
                {
                    Native.sqlite3_finalize(stmt);
                }
            }
            if (last == null) last = new ResultSet();
            last.RecordsAffected = anyDml ? total : -1;
            return last;
        }

        static void Bind(IntPtr stmt, int i, object v)
        {
            if (v == null || v is DBNull) { Native.sqlite3_bind_null(stmt, i); return; }
            switch (Type.GetTypeCode(v.GetType()))
            {
                case TypeCode.Boolean: Native.sqlite3_bind_int64(stmt, i, (bool)v ? -1 : 0); return;
                case TypeCode.Byte:
                case TypeCode.SByte:
                case TypeCode.Int16:
                case TypeCode.UInt16:
                case TypeCode.Int32:
                case TypeCode.UInt32:
                case TypeCode.Int64:
                    Native.sqlite3_bind_int64(stmt, i, Convert.ToInt64(v)); return;
                case TypeCode.UInt64:
                case TypeCode.Single:
                case TypeCode.Double:
                    Native.sqlite3_bind_double(stmt, i, Convert.ToDouble(v)); return;
                case TypeCode.Decimal:
                    // Decimal values are bound as double here, so they keep only double precision.
                    // Jet stores Currency and Decimal values exactly.
                    Native.sqlite3_bind_double(stmt, i, (double)(decimal)v); return;
                case TypeCode.DateTime:
                    BindText(stmt, i, AccessTypes.FormatDate((DateTime)v)); return;
                case TypeCode.String:
                    BindText(stmt, i, (string)v); return;
                case TypeCode.Char:
                    BindText(stmt, i, v.ToString()); return;
            }
            if (v is byte[] b) { Native.sqlite3_bind_blob(stmt, i, b, b.Length, Native.TRANSIENT); return; }
            if (v is Guid g) { BindText(stmt, i, g.ToString("B").ToUpperInvariant()); return; }
            if (v is TimeSpan ts) { BindText(stmt, i, AccessTypes.FormatDate(new DateTime(1899, 12, 30) + ts)); return; }
            BindText(stmt, i, Convert.ToString(v, CultureInfo.InvariantCulture));
        }

        static void BindText(IntPtr stmt, int i, string s)
        {
            var b = Encoding.UTF8.GetBytes(s);
            Native.sqlite3_bind_text(stmt, i, b, b.Length, Native.TRANSIENT);
        }

        static object ReadRaw(IntPtr stmt, int i)
        {
            switch (Native.sqlite3_column_type(stmt, i))
            {
                case Native.SQLITE_INTEGER: return Native.sqlite3_column_int64(stmt, i);
                case Native.SQLITE_FLOAT: return Native.sqlite3_column_double(stmt, i);
                case Native.SQLITE_TEXT:
                    {
                        IntPtr p = Native.sqlite3_column_text(stmt, i);
                        return Native.Str(p, Native.sqlite3_column_bytes(stmt, i));
                    }
                case Native.SQLITE_BLOB:
                    {
                        IntPtr p = Native.sqlite3_column_blob(stmt, i);
                        return Native.Bytes(p, Native.sqlite3_column_bytes(stmt, i));
                    }
                default: return DBNull.Value;
            }
        }

        /// <summary>Gives each column its Access type (from the declared type, else from the values) and converts the raw values.</summary>
        void Shape(ResultSet rs, List<object[]> raw, bool keyInfo)
        {
            for (int c = 0; c < rs.Columns.Count; c++)
            {
                var col = rs.Columns[c];
                AccessTypes.Info info;
                if (!string.IsNullOrEmpty(col.DeclType)) info = AccessTypes.FromDecl(col.DeclType);
                else info = AccessTypes.FromValues(raw, c);
                col.DataType = info.Type;
                col.ProviderType = info.OleDbType;
                col.Size = info.Size;
                col.IsLong = info.IsLong;
                if (col.Table != null && col.Origin != null)
                {
                    IntPtr dt, cs; int notNull, pk, autoInc;
                    if (Native.sqlite3_table_column_metadata(db, Native.Utf8z(col.Database), Native.Utf8z(col.Table), Native.Utf8z(col.Origin),
                        out dt, out cs, out notNull, out pk, out autoInc) == Native.SQLITE_OK)
                    {
                        col.AllowDBNull = notNull == 0 && pk == 0;
                        if (keyInfo)
                        {
                            col.IsKey = pk != 0;
                            col.IsAutoIncrement = autoInc != 0;
                        }
                    }
                }
                for (int r = 0; r < raw.Count; r++)
                    raw[r][c] = AccessTypes.Convert(raw[r][c], col.DataType);
            }
            rs.Rows = raw;
        }

        /// <summary>Key columns are reported only when the result holds the whole primary key of every table the
        /// query reads (as a provider adds hidden key columns otherwise); a partial key would merge rows on Load.</summary>
        void KeepWholeKeys(ResultSet rs, int tableRefs)
        {
            var keyed = rs.Columns.Where(c => c.IsKey).GroupBy(c => (c.Database ?? "main") + "." + c.Table, StringComparer.OrdinalIgnoreCase).ToList();
            bool whole = keyed.Count == tableRefs && keyed.Count > 0;
            foreach (var g in keyed)
            {
                var first = g.First();
                int pkCount = TableInfo(first.Table, first.Database ?? "main").Count(tc => tc.PkIndex > 0);
                if (g.Select(c => c.Origin).Distinct(StringComparer.OrdinalIgnoreCase).Count() != pkCount) whole = false;
            }
            if (!whole) foreach (var c in rs.Columns) c.IsKey = false;
        }

        /// <summary>Jet names a column that appears twice in a result (e.g. SELECT * over a join) as Table.Column.</summary>
        static void QualifyDuplicates(ResultSet rs)
        {
            // SQLite itself names a repeated column "Name:1"; Jet names each of them Table.Name.
            Func<ResultColumn, string> baseName = c =>
            {
                int colon = c.Name.LastIndexOf(':');
                if (colon > 0 && c.Origin != null && int.TryParse(c.Name.Substring(colon + 1), out int k) &&
                    string.Equals(c.Name.Substring(0, colon), c.Origin, StringComparison.OrdinalIgnoreCase)) return c.Origin;
                return c.Name;
            };
            var groups = rs.Columns.GroupBy(baseName, StringComparer.OrdinalIgnoreCase).Where(g => g.Count() > 1);
            foreach (var g in groups.ToList())
            {
                var cols = g.ToList();
                foreach (var c in cols)
                {
                    // A table read twice (e.g. through two subqueries) cannot be told apart here: those columns
                    // keep the plain name, which DataTable.Load numbers.
                    bool unique = c.Table != null && cols.Count(o => string.Equals(o.Table, c.Table, StringComparison.OrdinalIgnoreCase)) == 1;
                    c.Name = unique ? c.Table + "." + baseName(c) : baseName(c);
                }
            }
        }

        /// <summary>Column names, declared types and key flags of a table (PRAGMA table_info).</summary>
        public List<TableColumn> TableInfo(string table, string schema = "main")
        {
            var list = new List<TableColumn>();
            var rs = Execute("PRAGMA " + Q(schema) + ".table_info(" + Q(table) + ")", null, false);
            foreach (var row in rs.Rows)
            {
                var tc = new TableColumn
                {
                    Ordinal = System.Convert.ToInt32(row[0]),
                    Name = (string)row[1],
                    DeclType = row[2] as string ?? "",
                    NotNull = System.Convert.ToInt64(row[3]) != 0,
                    Default = row[4] is DBNull ? null : System.Convert.ToString(row[4], CultureInfo.InvariantCulture),
                    PkIndex = System.Convert.ToInt32(row[5]),
                };
                IntPtr dt, cs; int nn, pk, ai;
                if (Native.sqlite3_table_column_metadata(db, Native.Utf8z(schema), Native.Utf8z(table), Native.Utf8z(tc.Name), out dt, out cs, out nn, out pk, out ai) == Native.SQLITE_OK)
                {
                    tc.AutoIncrement = ai != 0;
                    tc.Collation = Native.Str(cs);
                }
                list.Add(tc);
            }
            return list;
        }

        public List<string[]> Tables(string schema = "main")
        {
            var list = new List<string[]>();
            var rs = Execute("SELECT name, type FROM " + Q(schema) + ".sqlite_master WHERE type IN ('table','view') AND substr(name, 1, 7) <> 'sqlite_' AND substr(name, 1, 5) <> '_jet_' ORDER BY name", null, false);
            foreach (var row in rs.Rows) list.Add(new[] { (string)row[0], (string)row[1] });
            if (schema == "main")
            {
                var links = Execute("SELECT name FROM sqlite_temp_master WHERE type = 'view' ORDER BY name", null, false);
                foreach (var row in links.Rows) list.Add(new[] { (string)row[0], "link" });
            }
            return list;
        }

        public static string Q(string name) { return "\"" + name.Replace("\"", "\"\"") + "\""; }

        public void Dispose()
        {
            if (db != IntPtr.Zero)
            {
                Native.sqlite3_close_v2(db);
                db = IntPtr.Zero;
            }
            GC.SuppressFinalize(this);
        }

        // A connection the caller never closes still lets go of its file.
        ~Engine()
        {
            if (db != IntPtr.Zero) Native.sqlite3_close_v2(db);
        }
    }

    internal sealed class TableColumn
    {
        public int Ordinal, PkIndex;
        public string Name, DeclType, Default, Collation;
        public bool NotNull, AutoIncrement;
    }
}
