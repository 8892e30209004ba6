/*
 * Runs a loopback TCP server that answers text commands from a fixed table, for tests whose code
 * talks to an instrument over a socket. The constructor builds the table, listens on a port the OS
 * picks, starts an accept thread and publishes the resource-to-endpoint mapping in
 * VISANS_RESOURCES. Each accepted client gets its own background thread running Serve, which
 * records every non-blank line in Received before answering it. Dispose clears the variable and
 * stops the listener, which ends the accept loop through the exception it then throws.
 */
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;

namespace TestLibraries.Tests
{
    /// <summary>
    /// A text instrument on 127.0.0.1 for the tests, named to the NI-VISA stand-in as a socket
    /// resource: answers *IDN?, *OPC? and the queries it is given, line by line (parts split on
    /// ";" answered together), and keeps what it was sent.
    /// </summary>
    public sealed class FakeInstrument : IDisposable
    {
        /// <summary>
        /// Port 0 asks the OS for a free port, and Port reads the assigned number back once the
        /// listener has started.
        /// </summary>
        private readonly TcpListener listener = new TcpListener(IPAddress.Loopback, 0);
        private readonly Dictionary<string, string> answers;
        /// <summary>
        /// A concurrent queue is used because Serve threads enqueue while the test thread reads it.
        /// </summary>
        public readonly ConcurrentQueue<string> Received = new ConcurrentQueue<string>();

        public FakeInstrument(string idn, Dictionary<string, string> queries)
        {
            // Lookups ignore case, and the *IDN? and *OPC? entries are set after the queries are
            // copied, so they replace any the caller supplied.
            answers = new Dictionary<string, string>(queries, StringComparer.OrdinalIgnoreCase) { ["*IDN?"] = idn, ["*OPC?"] = "1" };
            listener.Start();
            new Thread(AcceptLoop) { IsBackground = true }.Start();
            Environment.SetEnvironmentVariable("VISANS_RESOURCES", Resource + "=127.0.0.1:" + Port);
        }

        public int Port => ((IPEndPoint)listener.LocalEndpoint).Port;

        /// <summary>The DUT address as the executive holds it (interface TcpipSocket).</summary>
        public string Address => "127.0.0.1::" + Port;

        public string Resource => "TCPIP0::" + Address + "::SOCKET";

        private void AcceptLoop()
        {
            try
            {
                while (true)
                {
                    // Blocks until a client connects; Stop in Dispose makes it throw, the catch
                    // below swallows that, and the thread ends.
                    TcpClient client = listener.AcceptTcpClient();
                    new Thread(() => Serve(client)) { IsBackground = true }.Start();
                }
            }
            catch (SocketException) { }
            catch (ObjectDisposedException) { }
        }

        private void Serve(TcpClient client)
        {
            try
            {
                using (client)
                {
                    var reader = new StreamReader(client.GetStream(), Encoding.ASCII);
                    var writer = new StreamWriter(client.GetStream(), Encoding.ASCII) { AutoFlush = true, NewLine = "\n" };
                    string line;
                    while ((line = reader.ReadLine()) != null)
                    {
                        if (line.Trim() == "") continue;
                        Received.Enqueue(line.Trim());
                        var replies = new List<string>();
                        foreach (string part in line.Split(';'))
                        {
                            string command = part.Trim();
                            // A command ending in the two characters backslash and n has them cut
                            // off before lookup, and unknown commands add nothing.
                            if (command.EndsWith("\\n")) command = command.Substring(0, command.Length - 2);
                            if (answers.TryGetValue(command, out string reply)) replies.Add(reply);
                        }
                        // For "*IDN?;FOO;*OPC?" with FOO unknown, this writes "<idn>;1"; a line
                        // with no known command gets no reply at all.
                        if (replies.Count > 0) writer.WriteLine(string.Join(";", replies));
                    }
                }
            }
            catch (IOException) { }
            catch (ObjectDisposedException) { }
        }

        public void Dispose()
        {
            Environment.SetEnvironmentVariable("VISANS_RESOURCES", null);
            listener.Stop();
        }
    }
}
