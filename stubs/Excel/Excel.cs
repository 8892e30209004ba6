// Stand-in for Microsoft.Office.Interop.Excel, written from the calls Rendalor makes: a
// workbook of worksheets holding cell values. Where Excel would show the workbook
// (Application.Visible = True) each sheet is written to a CSV file in the temp folder.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;

namespace Microsoft.Office.Interop.Excel
{
    public class Application
    {
        private bool visible;
        public Workbooks Workbooks { get; } = new Workbooks();
        public bool Visible
        {
            get => visible;
            set { visible = value; if (value) foreach (var wb in Workbooks.items) wb.WriteFiles(); }
        }
    }

    public class Workbooks
    {
        internal readonly List<Workbook> items = new List<Workbook>();
        /// <summary>
        /// The template argument is ignored, whereas Excel would base the new workbook on it.
        /// </summary>
        public Workbook Add(object template = null) { var wb = new Workbook(); items.Add(wb); return wb; }
    }

    public class Workbook
    {
        public Sheets Worksheets { get; } = new Sheets();
        public Workbook() { Worksheets.items.Add(new Worksheet { Name = "Sheet1" }); }
        internal void WriteFiles()
        {
            foreach (var ws in Worksheets.items)
            {
                var path = Path.Combine(Path.GetTempPath(), string.Join("_", ws.Name.Split(Path.GetInvalidFileNameChars())) + ".csv");
                File.WriteAllText(path, ws.ToCsv());
                System.Diagnostics.Trace.WriteLine("Excel: worksheet " + ws.Name + " written to " + path);
            }
        }
    }

    public class Sheets
    {
        internal readonly List<Worksheet> items = new List<Worksheet>();
        /// <summary>1-based, as in Excel.</summary>
        [System.Runtime.CompilerServices.IndexerName("_Default")]
        public object this[object index] => Item(index);
        public object Item(object index)
        {
            if (index is string name) return items.First(w => w.Name == name);
            return items[Convert.ToInt32(index) - 1];
        }
    }

    public class Font { public object Bold { get; set; } = false; }

    public class Range
    {
        private readonly Worksheet sheet; private readonly int row, col;
        internal Range(Worksheet sheet, int row, int col) { this.sheet = sheet; this.row = row; this.col = col; }
        public object Value
        {
            get { sheet.cells.TryGetValue((row, col), out var v); return v; }
            set { sheet.cells[(row, col)] = value; }
        }
        public Font Font
        {
            get { if (!sheet.fonts.TryGetValue((row, col), out var f)) sheet.fonts[(row, col)] = f = new Font(); return f; }
        }
        /// <summary>
        /// Changes nothing in this stub, whereas Excel resizes the columns to fit their contents.
        /// </summary>
        public object AutoFit() { return true; }
    }

    public class Worksheet
    {
        internal readonly Dictionary<(int, int), object> cells = new Dictionary<(int, int), object>();
        internal readonly Dictionary<(int, int), Font> fonts = new Dictionary<(int, int), Font>();
        public string Name { get; set; } = "";
        public Range Columns => new Range(this, 0, 0);
        /// <summary>A cell in A1 notation ("B4").</summary>
        public Range Range(object cell1, object cell2 = null)
        {
            var m = Regex.Match(Convert.ToString(cell1).ToUpperInvariant(), @"^\$?([A-Z]+)\$?(\d+)$");
            if (!m.Success) throw new ArgumentException("Exception from HRESULT: 0x800A03EC");
            int col = m.Groups[1].Value.Aggregate(0, (a, c) => a * 26 + (c - 'A' + 1));
            return new Range(this, int.Parse(m.Groups[2].Value), col);
        }
        internal string ToCsv()
        {
            var sb = new StringBuilder();
            if (cells.Count == 0) return "";
            int rows = cells.Keys.Max(k => k.Item1), cols = cells.Keys.Max(k => k.Item2);
            for (int r = 1; r <= rows; r++)
            {
                var line = new List<string>();
                for (int c = 1; c <= cols; c++)
                {
                    cells.TryGetValue((r, c), out var v);
                    var s = Convert.ToString(v) ?? "";
                    line.Add(s.IndexOfAny(new[] { ',', '"', '\n' }) >= 0 ? "\"" + s.Replace("\"", "\"\"") + "\"" : s);
                }
                sb.AppendLine(string.Join(",", line));
            }
            return sb.ToString();
        }
    }
}
