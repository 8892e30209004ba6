// Stand-in for the Crystal Reports runtime (CrystalDecisions.CrystalReports.Engine,
// CrystalDecisions.Shared, CrystalDecisions.Windows.Forms), written from the calls Rendalor makes.
// A ReportDocument loads a report file, takes its data sources, parameter values and formula
// field texts; subreports are found by name; the viewer shows the data it was given.
// A report file here is plain text: "Report=<title>" names the report, each line
// "Subreport=<name>" names a subreport; lines starting with ";" are comments.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;

namespace CrystalDecisions.Shared
{
    public enum ReportObjectKind { FieldObject, TextObject, LineObject, BoxObject, SubreportObject, OlapGridObject, ChartObject, PictureObject, CrossTabObject, BlobFieldObject, MapObject, FieldHeadingObject }
}

namespace CrystalDecisions.CrystalReports.Engine
{
    using CrystalDecisions.Shared;

    public class LoadSaveReportException : Exception { public LoadSaveReportException(string m) : base(m) { } }

    public class FormulaFieldDefinition { public string Name { get; internal set; } public string Text { get; set; } = ""; }

    public class FormulaFieldDefinitions : IEnumerable
    {
        private readonly List<FormulaFieldDefinition> items = new List<FormulaFieldDefinition>();
        public FormulaFieldDefinition this[string name]
        {
            get
            {
                var f = items.FirstOrDefault(i => string.Equals(i.Name, name, StringComparison.OrdinalIgnoreCase));
                if (f == null) { f = new FormulaFieldDefinition { Name = name }; items.Add(f); }
                return f;
            }
        }
        public IEnumerator GetEnumerator() => items.GetEnumerator();
    }

    public class DataDefinition { public FormulaFieldDefinitions FormulaFields { get; } = new FormulaFieldDefinitions(); }

    public class ReportObject { public virtual ReportObjectKind Kind { get; internal set; } }

    public class SubreportObject : ReportObject
    {
        internal ReportDocument Parent;
        public override ReportObjectKind Kind => ReportObjectKind.SubreportObject;
        public string SubreportName { get; internal set; }
        public ReportDocument OpenSubreport(string subreportName) => Parent.OpenSubreport(subreportName);
    }

    public class ReportObjects : IEnumerable
    {
        internal readonly List<ReportObject> items = new List<ReportObject>();
        public IEnumerator GetEnumerator() => items.GetEnumerator();
    }

    public class Section { public ReportObjects ReportObjects { get; } = new ReportObjects(); }

    public class Sections : IEnumerable
    {
        internal readonly List<Section> items = new List<Section>();
        public IEnumerator GetEnumerator() => items.GetEnumerator();
    }

    public class ReportDefinition { public Sections Sections { get; } = new Sections(); }

    public class ReportDocument
    {
        private readonly Dictionary<string, ReportDocument> subreports = new Dictionary<string, ReportDocument>(StringComparer.OrdinalIgnoreCase);
        public ReportDefinition ReportDefinition { get; } = new ReportDefinition();
        public DataDefinition DataDefinition { get; } = new DataDefinition();
        // For the viewer: the report's title, the data handed to SetDataSource (a DataTable or a
        // DataSet) and the parameter values set.
        internal string Name { get; private set; } = "";
        internal object DataSource { get; private set; }
        internal Dictionary<string, object> ParameterValues { get; } = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);

        public void Load(string filename)
        {
            // The program names its reports with Windows separators ("...\Crystal Reports\X.rpt").
            var path = filename;
            if (!File.Exists(path)) path = filename.Replace('\\', Path.DirectorySeparatorChar);
            // Application.StartupPath is the host's folder when the program's classes run inside
            // another host (a test runner): the report folder beside the program's assemblies serves.
            if (!File.Exists(path))
            {
                var dir = Path.GetDirectoryName(path);
                var local = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, Path.GetFileName(dir ?? ""), Path.GetFileName(path));
                if (File.Exists(local)) path = local;
            }
            if (!File.Exists(path)) throw new LoadSaveReportException("Load report failed.\r\n" + filename);
            Name = Path.GetFileNameWithoutExtension(path);
            var section = new Section();
            foreach (var line in File.ReadAllLines(path))
            {
                var t = line.Trim();
                if (t.StartsWith("Report=", StringComparison.OrdinalIgnoreCase)) { Name = t.Substring("Report=".Length).Trim(); continue; }
                if (!t.StartsWith("Subreport=", StringComparison.OrdinalIgnoreCase)) continue;
                var name = t.Substring("Subreport=".Length).Trim();
                subreports[name] = new ReportDocument { Name = name };
                section.ReportObjects.items.Add(new SubreportObject { SubreportName = name, Parent = this });
            }
            ReportDefinition.Sections.items.Add(section);
        }

        public void SetDataSource(DataTable dataTable) { DataSource = dataTable; }
        public void SetDataSource(DataSet dataSet) { DataSource = dataSet; }
        public void SetParameterValue(string name, object val) { ParameterValues[name] = val; }

        public ReportDocument OpenSubreport(string subreportName)
        {
            if (!subreports.TryGetValue(subreportName, out var r)) throw new ArgumentException("Invalid subreport name.", nameof(subreportName));
            return r;
        }

        // The subreports, for the viewer.
        internal IEnumerable<ReportDocument> Subreports => subreports.Values;
    }
}
