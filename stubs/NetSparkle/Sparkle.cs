// Stand-in for AppLimit.NetSparkle's Sparkle (the updater), written from the calls Rendalor
// makes: StartLoop reads the appcast it was given (a local path or a file: URL) now and then every
// check period, and reports the newest version it finds there against the running (or reference)
// assembly's version through Trace. It goes to no network, downloads and installs nothing: an
// appcast at an http(s) address is reported as not read.
using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Xml.Linq;

namespace AppLimit.NetSparkle
{
    public class Sparkle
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
        /// <summary>The running (or reference) assembly's version at the last read.</summary>
        public string InstalledVersion { get; private set; }
        /// <summary>True when the last read found a version newer than the installed one.</summary>
        public bool UpdateAvailable { get; private set; }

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
                string path = appcastUrl;
                if (Uri.TryCreate(appcastUrl, UriKind.Absolute, out var uri) && uri.Scheme != Uri.UriSchemeFile && appcastUrl.Contains("://"))
                {
                    LatestVersion = null;
                    Trace.WriteLine("NetSparkle: " + appcastUrl + ": not read (no network here)");
                    return;
                }
                if (uri != null && uri.IsFile) path = uri.LocalPath;
                if (!File.Exists(path)) path = path.Replace('\\', Path.DirectorySeparatorChar);
                string xml = File.ReadAllText(path);
                XNamespace sparkle = "http://www.andymatuschak.org/xml-namespaces/sparkle";
                var versions = XDocument.Parse(xml).Descendants("enclosure")
                    .Select(e => (string)e.Attribute(sparkle + "version")).Where(v => v != null).ToList();
                LatestVersion = versions.OrderByDescending(v => Version.TryParse(v, out var p) ? p : new Version()).FirstOrDefault();
                var current = referenceAssembly != null && File.Exists(referenceAssembly)
                    ? AssemblyName.GetAssemblyName(referenceAssembly).Version
                    : Assembly.GetEntryAssembly()?.GetName().Version;
                InstalledVersion = current?.ToString();
                UpdateAvailable = LatestVersion != null && current != null && Version.TryParse(LatestVersion, out var latest) && latest > current;
                Trace.WriteLine("NetSparkle: " + appcastUrl + ": latest " + (LatestVersion ?? "none") + ", installed " + current
                    + (UpdateAvailable ? " - update available" : " - up to date"));
            }
            catch (Exception ex)
            {
                Trace.WriteLine("NetSparkle: cannot read appcast " + appcastUrl + ": " + ex.Message);
            }
        }
    }
}
