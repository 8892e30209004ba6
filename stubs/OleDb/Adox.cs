// Stands in for the ADOX (Microsoft ADO Ext. for DDL and Security) and ADODB (ActiveX Data Objects) COM
// libraries, with the members the project calls: ADOX.Catalog.Create makes an empty Access file (here an empty
// SQLite file) and opens it; ADOX.Table with the "Jet OLEDB:Create Link" properties, appended to a catalog's
// Tables, links a table of another file into the catalog's file (read through the OleDb stand-in);
// ADODB.Connection opens and closes a file.
using System;
using System.Collections.Generic;
using System.IO;
using OleDbStandIn;

namespace ADODB
{
    /// <summary>ADO connection to an Access file.</summary>
    public class Connection
    {
        internal Engine Engine;
        string connectionString = "";

        public string Provider { get; set; } = "Microsoft.Jet.OLEDB.4.0";

        public string ConnectionString
        {
            get { return connectionString; }
            set { connectionString = value ?? ""; }
        }

        /// <summary>1 when open (adStateOpen), 0 when closed (adStateClosed).</summary>
        public int State { get { return Engine != null ? 1 : 0; } }

        /// <summary>Opens the file named by the connection string (a bare file path, or Data Source=...).</summary>
        public void Open(string ConnectionString = "", string UserID = "", string Password = "", int Options = -1)
        {
            if (Engine != null) throw new InvalidOperationException("Operation is not allowed when the object is open.");
            if (!string.IsNullOrEmpty(ConnectionString)) this.ConnectionString = ConnectionString;
            string path = PathOf(this.connectionString);
            try
            {
                Engine = OleDbStandIn.ConnectionInfo.OpenFile(path, false);
            }
            catch (OleDbException ex)
            {
                throw new System.Runtime.InteropServices.COMException(ex.Message, unchecked((int)0x80004005));
            }
        }

        internal static string PathOf(string cs)
        {
            if (cs.IndexOf('=') < 0) return cs.Trim();
            string p = OleDbStandIn.ConnectionInfo.DataSource(cs);
            return p ?? "";
        }

        public void Close()
        {
            if (Engine == null) throw new System.Runtime.InteropServices.COMException("Operation is not allowed when the object is closed.", unchecked((int)0x800A0E78));
            Engine.Dispose();
            Engine = null;
        }
    }
}

namespace ADOX
{
    /// <summary>The catalog of an Access file.</summary>
    public class Catalog
    {
        object activeConnection;
        readonly Tables tables;

        public Catalog() { tables = new Tables(this); }

        /// <summary>The open ADODB.Connection of the catalog (set to an open connection, or got after Create).</summary>
        public object ActiveConnection
        {
            get { return activeConnection; }
            set
            {
                if (value is string s)
                {
                    var c = new ADODB.Connection();
                    c.Open(s);
                    activeConnection = c;
                }
                else activeConnection = value;
            }
        }

        public Tables Tables { get { return tables; } }

        /// <summary>Creates a new, empty Access file at the connection string's Data Source and opens it.</summary>
        public object Create(string ConnectString)
        {
            string path = OleDbStandIn.ConnectionInfo.DataSource(ConnectString);
            if (string.IsNullOrEmpty(path)) throw new System.Runtime.InteropServices.COMException("No Data Source given.", unchecked((int)0x80004005));
            string local = OleDbStandIn.ConnectionInfo.LocalPath(path);
            if (File.Exists(local)) throw new System.Runtime.InteropServices.COMException("Database already exists.", unchecked((int)0x80040E17));
            string dir = Path.GetDirectoryName(Path.GetFullPath(local));
            if (!Directory.Exists(dir)) throw new System.Runtime.InteropServices.COMException("Could not find path '" + path + "'.", unchecked((int)0x80004005));
            using (var e = new Engine(local, true))
            {
                // An empty SQLite file has no header until something is written; write the schema version so
                // the file is a database from the start.
                e.Execute("PRAGMA user_version = 1", null, false);
            }
            var c = new ADODB.Connection { Provider = OleDbStandIn.ConnectionInfo.Get(ConnectString, "Provider") ?? "Microsoft.Jet.OLEDB.4.0" };
            c.Open(local);
            activeConnection = c;
            return c;
        }

        internal Engine Engine
        {
            get
            {
                var c = activeConnection as ADODB.Connection;
                if (c == null || c.Engine == null) throw new System.Runtime.InteropServices.COMException("Operation is not allowed when the object is closed.", unchecked((int)0x800A0E78));
                return c.Engine;
            }
        }
    }

    /// <summary>The tables of a catalog (Append only, as called).</summary>
    public class Tables
    {
        readonly Catalog catalog;
        internal Tables(Catalog catalog) { this.catalog = catalog; }

        /// <summary>Appends a table; one with "Jet OLEDB:Create Link" = True links the remote table of another file.</summary>
        public void Append(object Item)
        {
            var t = Item as Table;
            if (t == null) throw new ArgumentException("An ADOX.Table is expected.", "Item");
            var engine = catalog.Engine;
            bool link = t.Properties.IsTrue("Jet OLEDB:Create Link");
            if (!link) throw new NotSupportedException("Only linked tables are appended through ADOX here; plain tables are made with CREATE TABLE.");
            string source = Convert.ToString(t.Properties["Jet OLEDB:Link Datasource"].Value);
            string remote = Convert.ToString(t.Properties["Jet OLEDB:Remote Table Name"].Value);
            if (string.IsNullOrEmpty(remote)) remote = t.Name;
            Links.Add(engine, t.Name, source, remote);
        }
    }

    /// <summary>A table definition.</summary>
    public class Table
    {
        readonly Properties properties = new Properties();
        public string Name { get; set; } = "";
        public Catalog ParentCatalog { get; set; }
        public Properties Properties { get { return properties; } }
    }

    /// <summary>Provider properties of a table, by name.</summary>
    public class Properties
    {
        readonly Dictionary<string, Property> items = new Dictionary<string, Property>(StringComparer.OrdinalIgnoreCase);

        public Property this[string name]
        {
            get
            {
                Property p;
                if (!items.TryGetValue(name, out p)) { p = new Property(name); items[name] = p; }
                return p;
            }
        }

        internal bool IsTrue(string name)
        {
            Property p;
            return items.TryGetValue(name, out p) && p.Value != null && Convert.ToBoolean(p.Value);
        }
    }

    public class Property
    {
        public Property(string name) { Name = name; }
        public string Name { get; private set; }
        public object Value { get; set; }
    }
}

namespace OleDbStandIn
{
    /// <summary>Linked tables: kept in the file's _jet_links table; each open attaches the source file and shows
    /// the remote table under the link's name (a temporary view).</summary>
    internal static class Links
    {
        public static void Add(Engine engine, string name, string source, string remote)
        {
            engine.Execute("CREATE TABLE IF NOT EXISTS _jet_links (Name TEXT PRIMARY KEY COLLATE NOCASE, Datasource TEXT, RemoteTable TEXT)", null, false);
            engine.Execute("INSERT OR REPLACE INTO _jet_links VALUES (?, ?, ?)", new object[] { name, source, remote }, false);
            Attach(engine);
        }

        public static void Attach(Engine engine)
        {
            var has = engine.Execute("SELECT count(*) FROM sqlite_master WHERE type='table' AND name='_jet_links'", null, false);
            if (Convert.ToInt64(has.Rows[0][0]) == 0) return;
            var rows = engine.Execute("SELECT Name, Datasource, RemoteTable FROM _jet_links", null, false).Rows;
            int n = 0;
            foreach (var r in rows)
            {
                n++;
                string alias = "lnk" + n;
                string path = ConnectionInfo.LocalPath((string)r[1]);
                try { engine.Execute("DETACH DATABASE " + alias, null, false); } catch (SqliteException) { }
                if (!File.Exists(path)) continue;
                engine.Execute("ATTACH DATABASE ? AS " + alias, new object[] { path }, false);
                engine.Execute("DROP VIEW IF EXISTS temp." + Engine.Q((string)r[0]), null, false);
                engine.Execute("CREATE TEMP VIEW " + Engine.Q((string)r[0]) + " AS SELECT * FROM " + alias + "." + Engine.Q((string)r[2]), null, false);
            }
        }
    }
}
