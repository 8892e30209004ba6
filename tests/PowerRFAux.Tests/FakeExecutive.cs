/*
 * Hosts an IAppInteraction service over net.tcp on a free loopback port, so a test library can
 * connect to it through Address. It answers the library's queries from public fields a test fills
 * in beforehand (Dut, PromptAnswer, Assets) or from fixed values. It queues the activity, prompts
 * and chart series it receives so tests can assert on them afterwards. One instance serves every
 * call and calls may run at the same time on WCF threads, which is why the records are concurrent
 * queues. Dispose closes the host and deletes the data folder.
 */
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.ServiceModel;
using Rendalor.TestLibrary.Common;
using Svc = Rendalor.TestLibrary.Common.Rendalor.Services;

namespace PowerRFAux.Tests
{
    /// <summary>
    /// The executive's side of the test-library contract for one simulated DUT: it answers the calls
    /// GenericTestClass makes (DUT, mode, assets, prompts) and records what the test reports.
    /// </summary>
    [ServiceBehavior(InstanceContextMode = InstanceContextMode.Single, ConcurrencyMode = ConcurrencyMode.Multiple, UseSynchronizationContext = false)]
    public sealed class FakeExecutive : IAppInteraction, IDisposable
    {
        /// <summary>
        /// Every activity message in arrival order. Log messages enter with a "log: " prefix, so
        /// the two sources can be told apart in ActivityText.
        /// </summary>
        public readonly ConcurrentQueue<string> Activity = new ConcurrentQueue<string>();
        public readonly ConcurrentQueue<string> Prompts = new ConcurrentQueue<string>();
        /// <summary>
        /// Only the series name of each chart update is kept; the data points are dropped.
        /// </summary>
        public readonly ConcurrentQueue<string> Charts = new ConcurrentQueue<string>();
        /// <summary>
        /// GetDUTInfo returns this as it is for any thread name, and it stays null until a test
        /// sets it.
        /// </summary>
        public Svc.DeviceInfo Dut;
        public int PromptAnswer = 1;   // MsgBoxResult.Ok
        public readonly string Address;
        /// <summary>
        /// Each instance gets its own folder under the temp path (the GUID in "N" form has no
        /// dashes), so tests running side by side never share files. Every directory query returns
        /// this folder.
        /// </summary>
        public readonly string DataFolder = Path.Combine(Path.GetTempPath(), "PowerRFAux.Tests." + Guid.NewGuid().ToString("N"));
        private readonly ServiceHost _host;

        public FakeExecutive()
        {
            Directory.CreateDirectory(DataFolder);
            // Binding to port 0 lets the OS pick a free port. The listener is stopped again at
            // once so the service host can bind that same port.
            var probe = new TcpListener(IPAddress.Loopback, 0);
            probe.Start();
            int port = ((IPEndPoint)probe.LocalEndpoint).Port;
            probe.Stop();
            Address = "net.tcp://127.0.0.1:" + port + "/RendalorExecutive";
            // Passing this instance makes WCF serve every call with it, which needs the Single
            // instance mode declared on the class.
            _host = new ServiceHost(this);
            _host.AddServiceEndpoint(typeof(IAppInteraction), new NetTcpBinding(SecurityMode.None), Address);
            _host.Open();
        }

        public string ActivityText => string.Join("\n", Activity);

        public void Dispose()
        {
            // Close waits for open calls to end. If it throws, Abort tears the host down so
            // Dispose does not fail here.
            try { _host.Close(); } catch (Exception) { _host.Abort(); }
            // The delete is recursive. An IOException, for example a file still open, leaves the
            // folder behind instead of failing the test.
            try { Directory.Delete(DataFolder, true); } catch (IOException) { }
        }

        /// <summary>The station assets allocated to each setup of the running test (none here: the DUT is the only instrument).</summary>
        public readonly Dictionary<long, List<Svc.AssetDetails>> Assets = new Dictionary<long, List<Svc.AssetDetails>>();
        /// <summary>
        /// The thread name is ignored: every thread gets the same dictionary, which the station
        /// fills per setup.
        /// </summary>
        public Dictionary<long, List<Svc.AssetDetails>> GetAssetsForTest(string threadName) => Assets;
        /// <summary>
        /// A new settings object is built on each call, in Simulation mode and with
        /// ContinueOnFailureFlag set.
        /// </summary>
        public Svc.TestExecutiveSetting GetTestExecutiveSetting() => new Svc.TestExecutiveSetting
        {
            TestExecutiveMode = Svc.ApplicationModeEnum.Simulation,
            TestStation = "STATION-1",
            ContinueOnFailureFlag = true,
            TestExecutiveVersion = "1.0",
            TestLibraryVersion = "1.0",
            TestLibraryGPRG = ""
        };
        /// <summary>
        /// Any directory name maps to the data folder.
        /// </summary>
        public string GetDirectoryPath(string dirName) => DataFolder;
        public string GetATEDataFolder() => DataFolder;
        public Svc.DeviceInfo GetDUTInfo(string threadName) => Dut;
        public Svc.ProductionTestModeEnum GetTestingMode(string threadName) => Svc.ProductionTestModeEnum.TestProduction;
        /// <summary>
        /// One value is shared by all threads, so the last SetProgress wins.
        /// </summary>
        private int _progress;
        public int GetProgress(string threadName) => _progress;
        public void SetProgress(string threadName, int value) => _progress = value;
        public string AppStartupPath() => AppDomain.CurrentDomain.BaseDirectory;
        public void UpdateLog(string message, TraceEventType severity) => Activity.Enqueue("log: " + message);
        public void UpdateActivity(string threadName, string message, bool insertTimestamp, string textColor, bool boldText) => Activity.Enqueue(message);
        public void UpdateChart(string threadName, string seriesName, List<double> xValue, List<double> yValue, List<double> upperLimit, List<double> lowerLimit) => Charts.Enqueue(seriesName);
        public void UpdateChartXValueString(string threadName, string seriesName, List<string> xValue, List<double> yValue, List<double> upperLimit, List<double> lowerLimit) => Charts.Enqueue(seriesName);
        public void UpdateChartAndLabels(string threadName, string seriesName, List<double> xValue, List<double> yValue, List<double> upperLimit, List<double> lowerLimit, string axisXlabel, string axisYlabel) => Charts.Enqueue(seriesName);
        public void UpdateChartXValueStringAndLabels(string threadName, string seriesName, List<string> xValue, List<double> yValue, List<double> upperLimit, List<double> lowerLimit, string axisXlabel, string axisYlabel) => Charts.Enqueue(seriesName);
        public void ReloadTestListAfterTest(string threadName) { }
        /// <summary>
        /// Records the prompt and answers with PromptAnswer whatever buttons or setup were asked
        /// for; a test sets 6 when it needs Yes.
        /// </summary>
        public int DisplayMsgBox(string threadName, string prompt, int buttons, long setupID)
        {
            Prompts.Enqueue(prompt);
            return PromptAnswer;
        }
        public void SetCurrentTestID(int currentTestID) { }
        /// <summary>
        /// Session storage is never allocated: the getter returns IntPtr.Zero, and set and free do
        /// nothing.
        /// </summary>
        public IntPtr GetDeviceSessionStorageHandle(string threadName, string storageName) => IntPtr.Zero;
        public void SetDeviceSessionStorageHandle(string threadname, string storageName, IntPtr storageHandle) { }
        public void FreeDeviceSessionStorageHandle(string threadName, string storageName) { }
        public bool IsDeviceSessionStorageHandleAllocated(string threadName, string storageName) => false;
        public string GetStringParameter(string threadName) => "";
        public int GetBatchSize(string threadName) => 0;
        public void SetChartLogarithmic(string threadName, bool isLogarithmic) { }
        public void SetInterfaceAddress(string threadName, string InterfaceAddress) { }
    }
}
