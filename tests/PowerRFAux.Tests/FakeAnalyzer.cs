/*
 * Opens a loopback listener on a free port, points VISANS_RESOURCES at it and serves each accepted
 * connection line by line on its own background thread. Every command is recorded before it is
 * answered. A query takes Responder's result if that is not null, else the answer of the longest
 * matching Answers prefix, else "0". Dispose stops accepting and clears the variable but leaves
 * open connections running.
 */
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;

namespace PowerRFAux.Tests
{
    /// <summary>
    /// A vector network analyser on 127.0.0.1 that the NI-VISA stand-in (stubs/VisaNS) reaches through
    /// the resource name given in VISANS_RESOURCES. Each line is one or more ';'-separated commands;
    /// every query among them is answered, the answers joined with ';'. Commands are recorded.
    /// </summary>
    public sealed class FakeAnalyzer : IDisposable
    {
        public const string Resource = "TCPIP0::127.0.0.1::INSTR";
        public readonly ConcurrentQueue<string> Commands = new ConcurrentQueue<string>();
        /// <summary>Answers to queries by command prefix (case-insensitive); the longest match wins.</summary>
        public readonly Dictionary<string, Func<string, string>> Answers = new Dictionary<string, Func<string, string>>(StringComparer.OrdinalIgnoreCase);
        /// <summary>Consulted before Answers for every command; a non-null result answers a query.</summary>
        public Func<string, string> Responder = command => null;
        /// <summary>
        /// Port 0 lets the system choose a free port, which the constructor reads back from
        /// LocalEndpoint.
        /// </summary>
        private readonly TcpListener _listener = new TcpListener(IPAddress.Loopback, 0);
        private volatile bool _stopped;

        public FakeAnalyzer(string identity)
        {
            Answers["*IDN?"] = q => identity;
            Answers["*OPC?"] = q => "1";
            _listener.Start();
            Environment.SetEnvironmentVariable("VISANS_RESOURCES", Resource + "=127.0.0.1:" + ((IPEndPoint)_listener.LocalEndpoint).Port);
            new Thread(AcceptLoop) { IsBackground = true }.Start();
        }

        public string CommandText => string.Join("\n", Commands);

        private void AcceptLoop()
        {
            while (!_stopped)
            {
                TcpClient client;
                try { client = _listener.AcceptTcpClient(); }
                catch (Exception) { return; }
                new Thread(() => Serve(client)) { IsBackground = true }.Start();
            }
        }

        private void Serve(TcpClient client)
        {
            using (client)
            using (var stream = client.GetStream())
            using (var reader = new StreamReader(stream, Encoding.ASCII))
            {
                try
                {
                    string line;
                    while ((line = reader.ReadLine()) != null)
                    {
                        var answers = new List<string>();
                        foreach (string part in line.Split(';').Select(p => p.Trim()).Where(p => p.Length > 0))
                        {
                            Commands.Enqueue(part);
                            // Called for non-queries too, so it can watch settings, but its result
                            // only answers a query.
                            string reply = Responder(part);
                            if (part.Contains("?"))
                                answers.Add(reply ?? Answer(part));
                        }
                        if (answers.Count > 0)
                        {
                            byte[] reply = Encoding.ASCII.GetBytes(string.Join(";", answers) + "\n");
                            stream.Write(reply, 0, reply.Length);
                        }
                    }
                }
                catch (IOException) { }
            }
        }

        private string Answer(string query)
        {
            // Example: with keys ":SENS1:CORR:COEF?" and ":SENS1:CORR:COEF? ED1", the query
            // ":SENS1:CORR:COEF? ED1" matches both and the longer key wins.
            string key = Answers.Keys.Where(k => query.StartsWith(k, StringComparison.OrdinalIgnoreCase)).OrderByDescending(k => k.Length).FirstOrDefault();
            return key == null ? "0" : Answers[key](query);
        }

        public void Dispose()
        {
            _stopped = true;
            _listener.Stop();
            Environment.SetEnvironmentVariable("VISANS_RESOURCES", null);
        }
    }
}
