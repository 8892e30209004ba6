// Stands in for the Jet/ACE OLE DB provider: connection strings (Provider=...; Data Source=<file>), the file
// behind them, and the provider's schema collections (GetSchema "Tables" / "Columns" in the OLE DB layout).
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.IO;

namespace OleDbStandIn
{
    internal static class ConnectionInfo
    {
        public static string Get(string connectionString, string key)
        {
            var b = new DbConnectionStringBuilder();
            try { b.ConnectionString = connectionString ?? ""; }
            catch (ArgumentException) { return null; }
            object v;
            return b.TryGetValue(key, out v) ? Convert.ToString(v) : null;
        }

        /// <summary>The file named by Data Source (or DBQ); |DataDirectory| is the AppDomain's DataDirectory or base folder.</summary>
        public static string DataSource(string connectionString)
        {
            string ds = Get(connectionString, "Data Source") ?? Get(connectionString, "DataSource") ?? Get(connectionString, "DBQ");
            if (ds == null) return null;
            ds = ds.Trim().Trim('"');
            if (ds.IndexOf("|DataDirectory|", StringComparison.OrdinalIgnoreCase) >= 0)
            {
                string dir = AppDomain.CurrentDomain.GetData("DataDirectory") as string;
                if (string.IsNullOrEmpty(dir)) dir = AppDomain.CurrentDomain.BaseDirectory;
                int i = ds.IndexOf("|DataDirectory|", StringComparison.OrdinalIgnoreCase);
                string rest = ds.Substring(i + "|DataDirectory|".Length).TrimStart('\\', '/');
                ds = Path.Combine(dir, rest);
            }
            return ds;
        }

        /// <summary>A Windows-style path as this machine names the file: '\' becomes '/', a drive letter is dropped, and each part is matched
        /// without regard to case where the exact name is missing (as MONO_IOMAP=all does for managed file calls).</summary>
        public static string LocalPath(string path)
        {
            if (Path.DirectorySeparatorChar == '\\' || string.IsNullOrEmpty(path)) return path;
            string p = path.Replace('\\', '/');
            if (p.Length >= 3 && char.IsLetter(p[0]) && p[1] == ':' && p[2] == '/') p = p.Substring(2);   // drive letter, as MONO_IOMAP drops it
            if (File.Exists(p) || Directory.Exists(p)) return p;
            bool rooted = p.StartsWith("/");
            string[] parts = p.Split(new[] { '/' }, StringSplitOptions.RemoveEmptyEntries);
            string cur = rooted ? "/" : ".";
            for (int i = 0; i < parts.Length; i++)
            {
                string next = Path.Combine(cur, parts[i]);
                if (!File.Exists(next) && !Directory.Exists(next) && Directory.Exists(cur))
                {
                    foreach (var e in Directory.EnumerateFileSystemEntries(cur))
                    {
                        if (string.Equals(Path.GetFileName(e), parts[i], StringComparison.OrdinalIgnoreCase)) { next = e; break; }
                    }
                }
                cur = next;
            }
            if (!rooted && cur.StartsWith("./")) cur = cur.Substring(2);
            return cur;
        }

        public static Engine OpenFile(string path, bool create)
        {
            string local = LocalPath(path);
            if (!create && !File.Exists(local))
                throw OleDbException.Make("Could not find file '" + path + "'.");
            try
            {
                return new Engine(local, create);
            }
            catch (SqliteException ex)
            {
                throw OleDbException.Make("Unrecognized database format '" + path + "'. (" + ex.Message + ")", ex);
            }
        }
    }

    internal static class Schema
    {
        public static DataTable Get(Engine engine, string collection, string[] restrictions)
        {
            string r(int i) => restrictions != null && restrictions.Length > i ? restrictions[i] : null;
            switch ((collection ?? "").ToLowerInvariant())
            {
                case "tables": return Tables(engine, r(2), r(3));
                // Views come back in the Tables layout, filtered to type VIEW. The OLE DB VIEWS
                // rowset has columns of its own, such as VIEW_DEFINITION, CHECK_OPTION and
                // IS_UPDATABLE.
                case "views": return Tables(engine, r(2), "VIEW");
                case "columns": return Columns(engine, r(2), r(3));
                // Only these four collections are listed and answered here. The OLE DB provider
                // also offers others, such as DataTypes, Restrictions, Indexes and Procedures;
                // here those fall through to the ArgumentException below.
                case "metadatacollections":
                    {
                        var t = new DataTable("MetaDataCollections");
                        t.Columns.Add("CollectionName", typeof(string));
                        t.Columns.Add("NumberOfRestrictions", typeof(int));
                        t.Columns.Add("NumberOfIdentifierParts", typeof(int));
                        t.Rows.Add("MetaDataCollections", 0, 0);
                        t.Rows.Add("Tables", 4, 3);
                        t.Rows.Add("Views", 3, 3);
                        t.Rows.Add("Columns", 4, 4);
                        return t;
                    }
            }
            throw new ArgumentException("The requested collection (" + collection + ") is not defined.");
        }

        static DataTable Tables(Engine engine, string name, string type)
        {
            var t = new DataTable("Tables");
            t.Columns.Add("TABLE_CATALOG", typeof(string));
            t.Columns.Add("TABLE_SCHEMA", typeof(string));
            t.Columns.Add("TABLE_NAME", typeof(string));
            t.Columns.Add("TABLE_TYPE", typeof(string));
            t.Columns.Add("TABLE_GUID", typeof(Guid));
            t.Columns.Add("DESCRIPTION", typeof(string));
            t.Columns.Add("TABLE_PROPID", typeof(long));
            t.Columns.Add("DATE_CREATED", typeof(DateTime));
            t.Columns.Add("DATE_MODIFIED", typeof(DateTime));
            // Every row gets the file's last write time as both its created and modified date,
            // whereas Jet reports each table's own dates.
            DateTime stamp = File.GetLastWriteTime(engine.Path);
            foreach (var tv in engine.Tables())
            {
                // Only TABLE, VIEW and LINK appear here. Jet also lists its internal tables, as
                // SYSTEM TABLE or ACCESS TABLE.
                string tableType = tv[1] == "view" ? "VIEW" : tv[1] == "link" ? "LINK" : "TABLE";
                if (name != null && !string.Equals(name, tv[0], StringComparison.OrdinalIgnoreCase)) continue;
                if (type != null && !string.Equals(type, tableType, StringComparison.OrdinalIgnoreCase)) continue;
                t.Rows.Add(DBNull.Value, DBNull.Value, tv[0], tableType, DBNull.Value, DBNull.Value, DBNull.Value, stamp, stamp);
            }
            return t;
        }

        static DataTable Columns(Engine engine, string table, string column)
        {
            var t = new DataTable("Columns");
            t.Columns.Add("TABLE_CATALOG", typeof(string));
            t.Columns.Add("TABLE_SCHEMA", typeof(string));
            t.Columns.Add("TABLE_NAME", typeof(string));
            t.Columns.Add("COLUMN_NAME", typeof(string));
            t.Columns.Add("COLUMN_GUID", typeof(Guid));
            t.Columns.Add("COLUMN_PROPID", typeof(long));
            t.Columns.Add("ORDINAL_POSITION", typeof(long));
            t.Columns.Add("COLUMN_HASDEFAULT", typeof(bool));
            t.Columns.Add("COLUMN_DEFAULT", typeof(string));
            t.Columns.Add("COLUMN_FLAGS", typeof(long));
            t.Columns.Add("IS_NULLABLE", typeof(bool));
            t.Columns.Add("DATA_TYPE", typeof(int));
            t.Columns.Add("TYPE_GUID", typeof(Guid));
            t.Columns.Add("CHARACTER_MAXIMUM_LENGTH", typeof(long));
            t.Columns.Add("CHARACTER_OCTET_LENGTH", typeof(long));
            t.Columns.Add("NUMERIC_PRECISION", typeof(int));
            t.Columns.Add("NUMERIC_SCALE", typeof(short));
            t.Columns.Add("DATETIME_PRECISION", typeof(long));
            t.Columns.Add("CHARACTER_SET_CATALOG", typeof(string));
            t.Columns.Add("CHARACTER_SET_SCHEMA", typeof(string));
            t.Columns.Add("CHARACTER_SET_NAME", typeof(string));
            t.Columns.Add("COLLATION_CATALOG", typeof(string));
            t.Columns.Add("COLLATION_SCHEMA", typeof(string));
            t.Columns.Add("COLLATION_NAME", typeof(string));
            t.Columns.Add("DOMAIN_CATALOG", typeof(string));
            t.Columns.Add("DOMAIN_SCHEMA", typeof(string));
            t.Columns.Add("DOMAIN_NAME", typeof(string));
            t.Columns.Add("DESCRIPTION", typeof(string));
            foreach (var tv in engine.Tables())
            {
                if (table != null && !string.Equals(table, tv[0], StringComparison.OrdinalIgnoreCase)) continue;
                foreach (var c in engine.TableInfo(tv[0]))
                {
                    if (column != null && !string.Equals(column, c.Name, StringComparison.OrdinalIgnoreCase)) continue;
                    var info = AccessTypes.FromDecl(c.DeclType);
                    var row = t.NewRow();
                    row["TABLE_NAME"] = tv[0];
                    row["COLUMN_NAME"] = c.Name;
                    row["ORDINAL_POSITION"] = (long)(c.Ordinal + 1);
                    row["COLUMN_HASDEFAULT"] = c.Default != null;
                    row["COLUMN_DEFAULT"] = (object)c.Default ?? DBNull.Value;
                    long flags = 0x4 | 0x8; // may write, write unknown
                    if (!c.NotNull && c.PkIndex == 0) flags |= 0x20 | 0x40; // nullable, may be null
                    if (info.IsLong) flags |= 0x80;
                    else if (info.Type != typeof(string) && info.Type != typeof(byte[])) flags |= 0x10; // fixed length
                    row["COLUMN_FLAGS"] = flags;
                    row["IS_NULLABLE"] = !c.NotNull && c.PkIndex == 0;
                    row["DATA_TYPE"] = info.OleDbType;
                    if (info.Type == typeof(string))
                    {
                        row["CHARACTER_MAXIMUM_LENGTH"] = info.IsLong ? 0L : (long)info.Size;
                        row["CHARACTER_OCTET_LENGTH"] = info.IsLong ? 0L : (long)info.Size * 2;
                    }
                    else if (info.Type == typeof(byte[]))
                    {
                        row["CHARACTER_MAXIMUM_LENGTH"] = 0L;
                        row["CHARACTER_OCTET_LENGTH"] = 0L;
                    }
                    switch (info.OleDbType)
                    {
                        case AccessTypes.T_Integer: row["NUMERIC_PRECISION"] = 10; break;
                        case AccessTypes.T_SmallInt: row["NUMERIC_PRECISION"] = 5; break;
                        case AccessTypes.T_UnsignedTinyInt: row["NUMERIC_PRECISION"] = 3; break;
                        case AccessTypes.T_BigInt: row["NUMERIC_PRECISION"] = 19; break;
                        case AccessTypes.T_Double: row["NUMERIC_PRECISION"] = 15; break;
                        case AccessTypes.T_Single: row["NUMERIC_PRECISION"] = 7; break;
                        case AccessTypes.T_Currency: row["NUMERIC_PRECISION"] = 19; break;
                        case AccessTypes.T_Numeric: row["NUMERIC_PRECISION"] = 18; row["NUMERIC_SCALE"] = (short)0; break;
                        case AccessTypes.T_Date: row["DATETIME_PRECISION"] = 0L; break;
                    }
                    t.Rows.Add(row);
                }
            }
            return t;
        }
    }
}
