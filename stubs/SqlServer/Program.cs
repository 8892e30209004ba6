// Stands in for SQL Server: a small server speaking TDS on 127.0.0.1 to the project's SqlConnection
// code and doing the work on SQLite (Mono.Data.Sqlite). Start it before the program:
//   mono SqlServerStandIn.exe [--port N] [--data DIR] [--schema FILE] [--login user:password]...
using System;
using System.Collections.Generic;
using System.Configuration;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Threading;

namespace SqlServerStandIn
{
    /// <summary>
    /// Reads app settings first and then command-line flags, which override them; any --login
    /// replaces the configured Logins list, and the data and schema paths resolve against the
    /// executable's folder. Main then accepts TCP clients on loopback without end and serves each
    /// on its own background thread.
    /// </summary>
    public sealed class Settings
    {
        /// <summary>
        /// The default port differs from SQL Server's usual 1433.
        /// </summary>
        public int Port = 14330;
        public string DataFolder = "SqlServerData";
        public string SchemaFile = "Schema/Rendalor.sql";
        public Dictionary<string, string> Logins = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
        public bool Verbose;

        public static Settings Load(string[] args)
        {
            var s = new Settings();
            var app = ConfigurationManager.AppSettings;
            if (app["Port"] != null) s.Port = int.Parse(app["Port"]);
            if (app["DataFolder"] != null) s.DataFolder = app["DataFolder"];
            if (app["SchemaFile"] != null) s.SchemaFile = app["SchemaFile"];
            var cmdLogins = new List<string>();
            for (int i = 0; i < args.Length; i++)
            {
                string a = args[i];
                string next = i + 1 < args.Length ? args[i + 1] : null;
                switch (a.ToLowerInvariant())
                {
                    case "--port": s.Port = int.Parse(next); i++; break;
                    case "--data": s.DataFolder = next; i++; break;
                    case "--schema": s.SchemaFile = next; i++; break;
                    case "--login": cmdLogins.Add(next); i++; break;
                    case "--verbose": s.Verbose = true; break;
                    default: throw new ArgumentException("unknown argument " + a);
                }
            }
            string list = cmdLogins.Count > 0 ? string.Join(";", cmdLogins) : app["Logins"];
            if (list != null)
                foreach (string pair in list.Split(new[] { ';' }, StringSplitOptions.RemoveEmptyEntries))
                {
                    int c = pair.IndexOf(':');
                    if (c > 0) s.Logins[pair.Substring(0, c)] = pair.Substring(c + 1);
                }
            string baseDir = AppDomain.CurrentDomain.BaseDirectory;
            s.DataFolder = Path.GetFullPath(Path.Combine(baseDir, s.DataFolder));
            s.SchemaFile = Path.GetFullPath(Path.Combine(baseDir, s.SchemaFile));
            return s;
        }
    }

    public static class Program
    {
        public static int Main(string[] args)
        {
            Settings settings;
            try { settings = Settings.Load(args); }
            catch (Exception ex)
            {
                Console.Error.WriteLine(ex.Message);
                Console.Error.WriteLine("usage: SqlServerStandIn.exe [--port N] [--data DIR] [--schema FILE] [--login user:password]... [--verbose]");
                return 2;
            }
            Engine.RegisterFunctions();
            var listener = new TcpListener(IPAddress.Loopback, settings.Port);
            listener.Start();
            // the line a starter waits for
            Console.WriteLine("listening on 127.0.0.1," + ((IPEndPoint)listener.LocalEndpoint).Port);
            Console.Out.Flush();
            while (true)
            {
                TcpClient client = listener.AcceptTcpClient();
                client.NoDelay = true;
                var session = new TdsSession(client, settings);
                var t = new Thread(session.Run) { IsBackground = true };
                t.Start();
            }
        }
    }
}
