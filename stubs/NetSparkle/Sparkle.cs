// Stand-in for AppLimit.NetSparkle's Sparkle (the updater), written from the calls 023_Rendalor
// makes: StartLoop reads the appcast it was given (a URL or a file) now and then every check
// period, and reports the newest version it finds there against the reference assembly's
// version through Trace. It downloads and installs nothing.
using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net;
using System.Reflection;
using System.Threading;
using System.Xml.Linq;

namespace AppLimit.NetSparkle
{
    public class Sparkle : IDisposable
    {
        private readonly string appcastUrl;
        private readonly string referenceAssembly;
        private Timer timer;

        public Sparkle(string appcastUrl) : this(appcastUrl, null) { }
        public Sparkle(string appcastUrl, string referenceAssembly)
        {
            this.appcastUrl = appcastUrl;
            this.referenceAssembly = referenceAssembly;
        }

        public bool ShowDiagnosticWindow { get; set; }
        /// <summary>The newest version the last read of the appcast found, or Nothing.</summary>
        public string LatestVersion { get; private set; }

        public void StartLoop(bool doInitialCheck, bool forceInitialCheck, TimeSpan checkFrequency)
        {
            StopLoop();
            var due = doInitialCheck ? TimeSpan.Zero : checkFrequency;
            timer = new Timer(_ => CheckForUpdates(), null, due, checkFrequency > TimeSpan.Zero ? checkFrequency : Timeout.InfiniteTimeSpan);
        }

        public void StopLoop() { timer?.Dispose(); timer = null; }

        private void CheckForUpdates()
        {
            try
            {
                string xml;
                if (File.Exists(appcastUrl)) xml = File.ReadAllText(appcastUrl);
                else using (var wc = new WebClient()) xml = wc.DownloadString(appcastUrl);
                XNamespace sparkle = "http://www.andymatuschak.org/xml-namespaces/sparkle";
                var versions = XDocument.Parse(xml).Descendants("enclosure")
                    .Select(e => (string)e.Attribute(sparkle + "version")).Where(v => v != null).ToList();
                LatestVersion = versions.OrderByDescending(v => Version.TryParse(v, out var p) ? p : new Version()).FirstOrDefault();
                var current = referenceAssembly != null && File.Exists(referenceAssembly)
                    ? AssemblyName.GetAssemblyName(referenceAssembly).Version
                    : Assembly.GetEntryAssembly()?.GetName().Version;
                Trace.WriteLine("NetSparkle: " + appcastUrl + ": latest " + (LatestVersion ?? "none") + ", installed " + current);
            }
            catch (Exception ex)
            {
                Trace.WriteLine("NetSparkle: cannot read appcast " + appcastUrl + ": " + ex.Message);
            }
        }

        public void Dispose() { StopLoop(); }
    }
}
