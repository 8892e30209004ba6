/*
 * Drives the real executive assembly in-process through reflection. The constructor fills the
 * static state of Rendalor.modGlobal and private fields of a frmMain (mode, station, license, one
 * worker for the DUT, assets, database adapter), then starts the executive's WCF service on a free
 * port. AddTest and AddTestPoints write the rows a test reads into a temporary Access file. Run
 * calls frmMain.InvokeTest on a thread named after the DUT while pumping this thread so service
 * calls can complete. Construct and Run on the same thread, since the constructor installs the
 * Windows Forms context the host takes.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Configuration;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using Rendalor.DatabaseLibrary;

namespace TestLibraries.Tests
{
    /// <summary>
    /// The executive as it runs a test: its window with one DUT tab, the worker and the DUT
    /// the service reports, its WCF service (StartWCF) and its InvokeTest on the DUT's thread,
    /// in Simulation mode, on a main DB in an Access file (the OleDb stand-in).
    /// </summary>
    public sealed class Executive : IDisposable
    {
        /// <summary>
        /// This one key names the tab, the worker entry, the asset entry and the thread Run uses.
        /// </summary>
        public const string DutKey = "MS46122B_1234";
        /// <summary>
        /// Covers instance and static, public and non-public members, so Get and Set reach private
        /// fields and modGlobal's static members alike.
        /// </summary>
        private const BindingFlags Any = BindingFlags.NonPublic | BindingFlags.Public | BindingFlags.Instance | BindingFlags.Static;

        /// <summary>The DUT a device tab holds; the service reads it late-bound.</summary>
        public class Dut
        {
            public string Address { get; set; } = "127.0.0.1::5025";
            public int InterfaceType { get; set; } = (int)Rendalor.Instrument.InstrumentObject.HWInterfaceType.TcpipSocket;
            public string Manufacturer { get; set; } = "Rendalor";
            public string ModelNumber { get; set; } = "MS46122B";
            public string SerialNumber { get; set; } = "1234";
            public string Version { get; set; } = "1.0";
        }

        private readonly Rendalor.frmMain frm;
        private readonly object host;
        /// <summary>
        /// GetTempFileName creates the empty file at once; Dispose deletes it.
        /// </summary>
        public readonly string DbFile = Path.GetTempFileName();
        public readonly Rendalor.DeviceStatus Status;
        public readonly Adapter Adapter;
        public readonly string PipeName;
        /// <summary>
        /// Filled from the adapter's AdapterError event and appended to Activity.
        /// </summary>
        public readonly List<string> AdapterErrors = new List<string>();

        /// <summary>
        /// Resolves the name on the given type rather than on target's type, field before property,
        /// so static members can be set with a null target. If neither exists, GetProperty returns
        /// null and the call throws NullReferenceException.
        /// </summary>
        private static void Set(object target, Type type, string name, object value)
        {
            FieldInfo field = type.GetField(name, Any);
            if (field != null) field.SetValue(target, value);
            else type.GetProperty(name, Any).SetValue(target, value);
        }

        /// <summary>
        /// Resolves the name on target's runtime type, field before property.
        /// </summary>
        private static object Get(object target, string name)
        {
            Type type = target.GetType();
            FieldInfo field = type.GetField(name, Any);
            return field != null ? field.GetValue(target) : type.GetProperty(name, Any).GetValue(target);
        }

        private static int FreePort()
        {
            // Port 0 lets the OS pick a port. The listener is stopped so the executive's host can
            // take that port.
            var probe = new TcpListener(IPAddress.Loopback, 0);
            probe.Start();
            int port = ((IPEndPoint)probe.LocalEndpoint).Port;
            probe.Stop();
            return port;
        }

        /// <summary>Runs Access SQL on the main DB file.</summary>
        public static void Execute(string file, params string[] sql)
        {
            // One connection serves the whole batch. Statements run in the order given, and the
            // first that fails throws, leaving the earlier ones applied.
            using (var conn = new OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + file))
            {
                conn.Open();
                foreach (string s in sql)
                    using (var cmd = new OleDbCommand(s, conn))
                        cmd.ExecuteNonQuery();
            }
        }

        /// <summary>
        /// The tables GetSpecsRow and the constructor read, with one test (testID) of the DUT's
        /// model: its Stimulas and SParameter fields, frequencies 300 kHz to 8 GHz.
        /// </summary>
        public void AddTest(long testID, string stimulas, string sParameter = "")
        {
            // The schema is created in the same batch as the rows, so this runs once per
            // Executive. Each lookup table holds only its ID column, with the single value 1 the
            // test row points to. Spec 1 has upper limit 1, lower limit 0, and sweeps 300 kHz to 8
            // GHz for model MS46122B.
            Execute(DbFile,
                "CREATE TABLE TestSetupJoin (TestID LONG, SetupID LONG, SetupSequence LONG)",
                "CREATE TABLE Tests (TestID LONG, TestDescription TEXT(255), MeasurementDescription TEXT(255), GroupID LONG, TestListModID LONG, TestFlowID LONG, ResultTypeID LONG, Stimulas MEMO)",
                "CREATE TABLE TestGroup (GroupID LONG)",
                "CREATE TABLE TestListModifiers (TestListModID LONG)",
                "CREATE TABLE TestFlow (TestFlowID LONG)",
                "CREATE TABLE TestResultType (ResultTypeID LONG)",
                "CREATE TABLE Specifications (SpecsID LONG, TestID LONG, TestSpecUpperLimit DOUBLE, TestSpecLowerLimit DOUBLE, SpecUnits TEXT(50), SpecDescription TEXT(255), " +
                "StartFreq DOUBLE, StartFreqUnits TEXT(10), StopFreq DOUBLE, StopFreqUnits TEXT(10), SParameter TEXT(50))",
                "CREATE TABLE ModelSpecsJoin (ModelID LONG, SpecsID LONG, ProductionTest YESNO, ProductionSequence LONG)",
                "CREATE TABLE Models (ModelID LONG, ModelDescription TEXT(50))",
                "INSERT INTO Tests VALUES (" + testID + ", 'Test', 'Measurement', 1, 1, 1, 1, '" + stimulas + "')",
                "INSERT INTO TestGroup VALUES (1)",
                "INSERT INTO TestListModifiers VALUES (1)",
                "INSERT INTO TestFlow VALUES (1)",
                "INSERT INTO TestResultType VALUES (1)",
                "INSERT INTO Specifications VALUES (1, " + testID + ", 1, 0, '', NULL, 300, 'kHz', 8, 'GHz', '" + sParameter + "')",
                "INSERT INTO ModelSpecsJoin VALUES (1, 1, True, 1)",
                "INSERT INTO Models VALUES (1, 'MS46122B')");
        }

        /// <summary>The current test points of a test, each with its Parameter1 value.</summary>
        public void AddTestPoints(long testID, params double[] parameter1)
        {
            // Like AddTest, this creates its own tables, so it runs once per Executive. All points
            // go into set 1 of the test.
            var sql = new List<string> {
                "CREATE TABLE TestPointSet (SetID LONG, TestID LONG)",
                "CREATE TABLE TestPoints (TestPointID LONG, SetID LONG, Parameter1 DOUBLE, Parameter1Unit TEXT(10), Parameter2 DOUBLE, Parameter2Unit TEXT(10), " +
                "Parameter3 DOUBLE, Parameter3Unit TEXT(10), Parameter4 DOUBLE, Parameter4Unit TEXT(10), Parameter5 DOUBLE, Parameter5Unit TEXT(10), " +
                "StringParameter TEXT(50), StringParameterDescription TEXT(50), TestPointSequence LONG, Reported YESNO, IsCurrent YESNO)",
                "INSERT INTO TestPointSet VALUES (1, " + testID + ")" };
            // Points are numbered 1, 2, ... in both ID and sequence, and only Parameter1 is
            // filled. Example: AddTestPoints(5, 1e9, 2e9) writes points 1 and 2 with Parameter1
            // 1000000000 and 2000000000.
            for (int i = 0; i < parameter1.Length; i++)
                sql.Add("INSERT INTO TestPoints (TestPointID, SetID, Parameter1, TestPointSequence, Reported, IsCurrent) VALUES (" + (i + 1) + ", 1, " + parameter1[i] + ", " + (i + 1) + ", True, True)");
            Execute(DbFile, sql.ToArray());
        }

        public Executive(Dut dut)
        {
            // The executive's file log goes under the user's config folder; a folder of this
            // process's own keeps it apart from other test processes that run the executive.
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Path.Combine(Path.GetTempPath(), "TestLibraries.Tests." + System.Diagnostics.Process.GetCurrentProcess().Id));
            // The executive assembly is found through one of its public types; the other types are
            // fetched from it by name.
            Assembly exe = typeof(Rendalor.Services.ExecutiveInteraction).Assembly;
            Type globals = exe.GetType("Rendalor.modGlobal", true);
            // Default is the settings instance the executive reads. Nothing here saves the values
            // written below.
            var settings = (SettingsBase)exe.GetType("Rendalor.My.MySettings", true).GetProperty("Default", Any).GetValue(null);
            PipeName = "net.tcp://127.0.0.1:" + FreePort() + "/TestLibrariesTests";
            settings["PIPE_NAME"] = PipeName;
            // The test output folder with exactly one trailing separator, whatever the base
            // directory ended with.
            settings["DirTestLibrary"] = AppDomain.CurrentDomain.BaseDirectory.TrimEnd('/', '\\') + Path.DirectorySeparatorChar;

            // The executive's UI thread, whose context the service host takes (xunit sets its own).
            SynchronizationContext.SetSynchronizationContext(new WindowsFormsSynchronizationContext());
            // Created after the context is installed, so the form belongs to this thread.
            frm = new Rendalor.frmMain();
            // Takes the first device tab and that tab's first control and renames both to DutKey.
            // The control is the DeviceStatus whose log and progress bar Activity and Progress
            // read.
            TabPage page = ((TabControl)Get(frm, "tabDevices")).TabPages[0];
            page.Name = DutKey;
            page.Controls[0].Name = DutKey;
            Status = (Rendalor.DeviceStatus)page.Controls[0];
            FieldInfo mode = globals.GetField("appMode", Any);
            // The enum type comes from the field itself, so "Simulation" is parsed into whatever
            // enum appMode declares.
            mode.SetValue(null, Enum.Parse(mode.FieldType, "Simulation"));
            Set(null, globals, "testExecutive", frm);
            Set(null, globals, "stationName", "STATION-7");
            Set(null, globals, "myLicense", new Rendalor.OpenLicense(""));
            Type workerType = exe.GetType("Rendalor.modGlobal+ExecutiveWorker", true);
            object worker = Activator.CreateInstance(workerType);
            // The Dut object goes in as it is; the service reads its properties late-bound.
            Set(worker, workerType, "DUT", dut);
            // Example: "MS46122B (S/N: 1234)".
            Set(worker, workerType, "DUTName", dut.ModelNumber + " (S/N: " + dut.SerialNumber + ")");
            // The worker type is known only at run time, so the dictionary type is built with
            // MakeGenericType and filled through the non-generic IDictionary.
            var workers = (IDictionary)Activator.CreateInstance(typeof(Dictionary<,>).MakeGenericType(typeof(string), workerType));
            workers.Add(DutKey, worker);
            Set(null, globals, "workerLookup", workers);
            // The DUT starts with an empty asset map.
            Set(frm, typeof(Rendalor.frmMain), "assetsInUse", new Dictionary<string, Dictionary<long, List<List<object>>>>
                { { DutKey, new Dictionary<long, List<List<object>>>() } });
            Adapter = new Adapter(Transaction.TransactionType.MSAccess, DbFile);
            // Each adapter error is kept so it shows in Activity and in timeout messages.
            Adapter.AdapterError += message => AdapterErrors.Add(message);
            Set(frm, typeof(Rendalor.frmMain), "dbAdapter", Adapter);

            // Called last, once settings, globals and the adapter are in place. A false return
            // makes construction throw.
            if (!(bool)typeof(Rendalor.frmMain).GetMethod("StartWCF", Any).Invoke(frm, null))
                throw new InvalidOperationException("StartWCF failed");
            // Kept so Dispose can abort the service.
            host = Get(frm, "host");
        }

        /// <summary>The executive's InvokeTest on the DUT's thread, while this (UI) thread serves the service calls.</summary>
        public int Run(string libraryFile, string className, string methodName, long testID)
        {
            object result = null;
            Exception failure = null;
            var run = new Thread(() =>
            {
                try
                {
                    // InvokeTest gets the library file, class, method and a one-element test ID
                    // array.
                    result = typeof(Rendalor.frmMain).GetMethod("InvokeTest", Any).Invoke(frm, new object[] { libraryFile, className, methodName, new long[] { testID } });
                }
                catch (Exception ex) { failure = ex; }
            }) { Name = DutKey, IsBackground = true };
            run.Start();
            // Allows 40 seconds. Meanwhile this thread pumps its message queue every 5 ms, so
            // service calls posted to the UI context run while the test waits on them.
            DateTime deadline = DateTime.Now.AddSeconds(40);
            while (run.IsAlive && DateTime.Now < deadline)
            {
                Application.DoEvents();
                Thread.Sleep(5);
            }
            // A hang ends in a TimeoutException that carries the DUT's activity.
            if (run.IsAlive) throw new TimeoutException("the test run did not end: " + Activity);
            // Rethrows what MethodInfo.Invoke threw, normally a TargetInvocationException wrapping
            // the executive's own exception.
            if (failure != null) throw failure;
            return (int)result;
        }

        /// <summary>The DUT tab's activity, then the adapter's errors.</summary>
        public string Activity => ((RichTextBox)Get(Status, "rtbActivityLog")).Text + string.Join("\n", AdapterErrors);

        /// <summary>
        /// The current value of the DUT tab's ProgressBar control.
        /// </summary>
        public int Progress => ((ProgressBar)Get(Status, "ProgressBar")).Value;

        /// <summary>
        /// Abort stops the service without waiting for open calls; the form and then the database
        /// file go after it.
        /// </summary>
        public void Dispose()
        {
            ((System.ServiceModel.ICommunicationObject)host)?.Abort();
            frm.Dispose();
            File.Delete(DbFile);
        }
    }
}
