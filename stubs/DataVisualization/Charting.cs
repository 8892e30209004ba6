// Stand-in for System.Windows.Forms.DataVisualization.Charting (MSChart), written from the
// calls 023_Rendalor makes: it holds chart areas, series, points, axes, titles and legends as
// the code sets and reads them, and paints each series as lines. Members nobody calls are absent.
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Drawing;
using System.Drawing.Printing;
using System.Linq;
using System.Windows.Forms;

namespace System.Windows.Forms.DataVisualization.Charting
{
    public enum ChartDashStyle { NotSet, Dash, DashDot, DashDotDot, Dot, Solid }
    public enum GradientStyle { None, LeftRight, TopBottom, Center, DiagonalLeft, DiagonalRight, HorizontalCenter, VerticalCenter }
    public enum SeriesChartType { Point, FastPoint, Bubble, Line, Spline, StepLine, FastLine, Bar, StackedBar, StackedBar100, Column }
    public enum ChartImageFormat { Jpeg, Png, Bmp, Tiff, Gif, Emf, EmfDual, EmfPlus }
    public enum ChartElementType { Nothing, Title, PlottingArea, Axis, TickMarks, Gridlines, StripLines, AxisLabelImage, AxisLabels, AxisTitle, ScrollBarThumbTracker, ScrollBarSmallDecrement, ScrollBarSmallIncrement, ScrollBarLargeDecrement, ScrollBarLargeIncrement, ScrollBarZoomReset, DataPoint, DataPointLabel, LegendArea, LegendTitle, LegendHeader, LegendItem, Annotation }
    public enum MarkerStyle { None, Square, Circle, Diamond, Triangle, Cross, Star4, Star5, Star6, Star10 }

    public abstract class ChartNamedElement
    {
        public string Name { get; set; }
        public object Tag { get; set; }
        internal Chart Owner;
    }

    public class ChartNamedElementCollection<T> : Collection<T> where T : ChartNamedElement
    {
        internal Chart Owner;
        public T this[string name]
        {
            get
            {
                T item = FindByName(name);
                if (item == null) throw new ArgumentException("A chart element with the name '" + name + "' could not be found in the '" + GetType().Name + "'.");
                return item;
            }
        }
        public T FindByName(string name) { return this.FirstOrDefault(i => i.Name == name); }
        public int IndexOf(string name) { for (int i = 0; i < Count; i++) if (this[i].Name == name) return i; return -1; }
        protected override void InsertItem(int index, T item) { item.Owner = Owner; base.InsertItem(index, item); Owner?.Invalidate(); }
        protected override void RemoveItem(int index) { base.RemoveItem(index); Owner?.Invalidate(); }
        protected override void ClearItems() { base.ClearItems(); Owner?.Invalidate(); }
    }

    public class Grid { public Color LineColor { get; set; } public ChartDashStyle LineDashStyle { get; set; } public bool Enabled { get; set; } = true; }
    public class LabelStyle { public Font Font { get; set; } public string Format { get; set; } public bool Enabled { get; set; } = true; public double Angle { get; set; } }
    public class AxisScrollBar { public bool IsPositionedInside { get; set; } public bool Enabled { get; set; } = true; }

    public class AxisScaleView
    {
        public bool Zoomable { get; set; } = true;
        public bool IsZoomed { get; private set; }
        public void ZoomReset(int numberOfViews) { IsZoomed = false; }
        public void ZoomReset() { IsZoomed = false; }
    }

    public class Axis
    {
        public bool IsLabelAutoFit { get; set; } = true;
        public bool IsStartedFromZero { get; set; } = true;
        public bool IsLogarithmic { get; set; }
        public int LabelAutoFitMaxFontSize { get; set; } = 10;
        public int LabelAutoFitMinFontSize { get; set; } = 6;
        public LabelStyle LabelStyle { get; set; } = new LabelStyle();
        public Grid MajorGrid { get; set; } = new Grid();
        public Grid MinorGrid { get; set; } = new Grid { Enabled = false };
        public double Minimum { get; set; } = double.NaN;
        public double Maximum { get; set; } = double.NaN;
        public double Interval { get; set; }
        public string Title { get; set; } = "";
        public AxisScaleView ScaleView { get; } = new AxisScaleView();
        public AxisScrollBar ScrollBar { get; } = new AxisScrollBar();
    }

    public class Cursor
    {
        public Color LineColor { get; set; } = Color.Red;
        public ChartDashStyle LineDashStyle { get; set; } = ChartDashStyle.Solid;
        public bool IsUserEnabled { get; set; }
        public bool IsUserSelectionEnabled { get; set; }
    }

    public class ChartArea : ChartNamedElement
    {
        public ChartArea() { }
        public ChartArea(string name) { Name = name; }
        public Axis AxisX { get; } = new Axis();
        public Axis AxisY { get; } = new Axis();
        public Axis AxisX2 { get; } = new Axis();
        public Axis AxisY2 { get; } = new Axis();
        public Cursor CursorX { get; } = new Cursor();
        public Cursor CursorY { get; } = new Cursor();
        public Color BackColor { get; set; } = Color.Transparent;
        public ChartDashStyle BorderDashStyle { get; set; }
        public Color BorderColor { get; set; } = Color.Black;
    }

    public class Legend : ChartNamedElement
    {
        public Legend() { }
        public Legend(string name) { Name = name; }
        public bool Enabled { get; set; } = true;
        public Color BackColor { get; set; }
        public Color BorderColor { get; set; }
    }

    public class Title : ChartNamedElement
    {
        public Title() { }
        public Title(string text) { Text = text; }
        public string Text { get; set; } = "";
        public Font Font { get; set; }
        public Color ForeColor { get; set; } = Color.Black;
    }

    public class DataPoint
    {
        public DataPoint() { YValues = new double[] { 0 }; }
        public DataPoint(double xValue, double yValue) { XValue = xValue; YValues = new double[] { yValue }; }
        public double XValue { get; set; }
        public double[] YValues { get; set; }
        public string AxisLabel { get; set; } = "";
        public string ToolTip { get; set; } = "";
        public string Label { get; set; } = "";
        public Color Color { get; set; } = Color.Empty;
        public MarkerStyle MarkerStyle { get; set; }
        public int MarkerSize { get; set; } = 5;
        public Color MarkerColor { get; set; } = Color.Empty;
        public Color MarkerBorderColor { get; set; } = Color.Empty;
        public bool IsValueShownAsLabel { get; set; }
        public object Tag { get; set; }
    }

    public class DataPointCollection : Collection<DataPoint>
    {
        internal Series Owner;
        public int AddXY(object xValue, params object[] yValue)
        {
            var p = new DataPoint();
            if (xValue is string s) { p.AxisLabel = s; p.XValue = Count + 1; }
            else p.XValue = Convert.ToDouble(xValue);
            p.YValues = yValue.Select(v => Convert.ToDouble(v)).ToArray();
            Add(p);
            return Count - 1;
        }
        public int AddY(params object[] yValue)
        {
            var p = new DataPoint { XValue = Count + 1, YValues = yValue.Select(v => Convert.ToDouble(v)).ToArray() };
            Add(p);
            return Count - 1;
        }
        public DataPoint FindMaxByValue() { return this.OrderByDescending(p => p.YValues[0]).FirstOrDefault(); }
        public DataPoint FindMinByValue() { return this.OrderBy(p => p.YValues[0]).FirstOrDefault(); }
        protected override void InsertItem(int index, DataPoint item) { base.InsertItem(index, item); Owner?.Owner?.Invalidate(); }
        protected override void ClearItems() { base.ClearItems(); Owner?.Owner?.Invalidate(); }
    }

    public class Series : ChartNamedElement
    {
        public Series() { Points = new DataPointCollection { Owner = this }; }
        public Series(string name) : this() { Name = name; }
        public DataPointCollection Points { get; private set; }
        public SeriesChartType ChartType { get; set; } = SeriesChartType.Column;
        public string ChartArea { get; set; } = "";
        public string Legend { get; set; } = "";
        public Color Color { get; set; } = Color.Empty;
        public int BorderWidth { get; set; } = 1;
        public ChartDashStyle BorderDashStyle { get; set; } = ChartDashStyle.Solid;
        public MarkerStyle MarkerStyle { get; set; }
        public int MarkerSize { get; set; } = 5;
        public bool IsVisibleInLegend { get; set; } = true;
        public bool IsValueShownAsLabel { get; set; }
        public string ToolTip { get; set; } = "";
        public string LegendText { get; set; } = "";
    }

    public class ChartAreaCollection : ChartNamedElementCollection<ChartArea> { public ChartArea Add(string name) { var a = new ChartArea(name); Add(a); return a; } }
    public class LegendCollection : ChartNamedElementCollection<Legend> { public Legend Add(string name) { var l = new Legend(name); Add(l); return l; } }
    public class TitleCollection : ChartNamedElementCollection<Title> { public Title Add(string text) { var t = new Title(text); Add(t); return t; } }
    public class SeriesCollection : ChartNamedElementCollection<Series> { public Series Add(string name) { var s = new Series(name); Add(s); return s; } }

    public class HitTestResult
    {
        public ChartElementType ChartElementType { get; internal set; }
        public int PointIndex { get; internal set; } = -1;
        public Series Series { get; internal set; }
        public ChartArea ChartArea { get; internal set; }
        public object Object { get; internal set; }
    }

    public class PrintingManager
    {
        private readonly Chart chart;
        internal PrintingManager(Chart chart) { this.chart = chart; PrintDocument = new PrintDocument(); }
        public PrintDocument PrintDocument { get; set; }
        public void PrintPreview()
        {
            using (var dlg = new PrintPreviewDialog { Document = PrintDocument }) dlg.ShowDialog();
        }
        public void PrintPaint(Graphics graphics, Rectangle position) { chart.PaintTo(graphics, position); }
    }

    public class Chart : Control, System.ComponentModel.ISupportInitialize
    {
        public Chart()
        {
            ChartAreas = new ChartAreaCollection { Owner = this };
            Legends = new LegendCollection { Owner = this };
            Titles = new TitleCollection { Owner = this };
            Series = new SeriesCollection { Owner = this };
            Printing = new PrintingManager(this);
            SetStyle(ControlStyles.OptimizedDoubleBuffer | ControlStyles.AllPaintingInWmPaint | ControlStyles.ResizeRedraw, true);
            BackColor = Color.White;
        }
        public ChartAreaCollection ChartAreas { get; private set; }
        public LegendCollection Legends { get; private set; }
        public TitleCollection Titles { get; private set; }
        public SeriesCollection Series { get; private set; }
        public PrintingManager Printing { get; private set; }
        public GradientStyle BackGradientStyle { get; set; }
        public Color BackSecondaryColor { get; set; }
        public Color BorderlineColor { get; set; }
        public ChartDashStyle BorderlineDashStyle { get; set; }
        public void BeginInit() { }
        public void EndInit() { Invalidate(); }

        public void SaveImage(string imageFileName, ChartImageFormat format)
        {
            using (var bmp = new Bitmap(Math.Max(Width, 1), Math.Max(Height, 1)))
            {
                using (var g = Graphics.FromImage(bmp)) PaintTo(g, new Rectangle(0, 0, bmp.Width, bmp.Height));
                System.Drawing.Imaging.ImageFormat f = System.Drawing.Imaging.ImageFormat.Png;
                switch (format)
                {
                    case ChartImageFormat.Jpeg: f = System.Drawing.Imaging.ImageFormat.Jpeg; break;
                    case ChartImageFormat.Bmp: f = System.Drawing.Imaging.ImageFormat.Bmp; break;
                    case ChartImageFormat.Gif: f = System.Drawing.Imaging.ImageFormat.Gif; break;
                    case ChartImageFormat.Tiff: f = System.Drawing.Imaging.ImageFormat.Tiff; break;
                }
                bmp.Save(imageFileName, f);
            }
        }

        private Rectangle plot;

        private void Range(Func<Axis> axis, Func<DataPoint, double> value, out double min, out double max)
        {
            var vals = Series.SelectMany(s => s.Points).Select(value).Where(v => !double.IsNaN(v) && !double.IsInfinity(v)).ToList();
            min = vals.Count > 0 ? vals.Min() : 0; max = vals.Count > 0 ? vals.Max() : 1;
            var a = axis();
            if (a != null) { if (!double.IsNaN(a.Minimum)) min = a.Minimum; if (!double.IsNaN(a.Maximum)) max = a.Maximum; }
            if (max <= min) { max = min + 1; }
        }

        public HitTestResult HitTest(int x, int y)
        {
            var r = new HitTestResult { ChartElementType = plot.Contains(x, y) ? ChartElementType.PlottingArea : ChartElementType.Nothing };
            if (ChartAreas.Count == 0) return r;
            var area = ChartAreas[0];
            Range(() => area.AxisX, p => p.XValue, out double x0, out double x1);
            Range(() => area.AxisY, p => p.YValues.Length > 0 ? p.YValues[0] : double.NaN, out double y0, out double y1);
            foreach (var s in Series)
                for (int i = 0; i < s.Points.Count; i++)
                {
                    var p = s.Points[i];
                    float px = plot.Left + (float)((p.XValue - x0) / (x1 - x0) * plot.Width);
                    float py = plot.Bottom - (float)((p.YValues[0] - y0) / (y1 - y0) * plot.Height);
                    if (Math.Abs(px - x) <= 4 && Math.Abs(py - y) <= 4)
                        return new HitTestResult { ChartElementType = ChartElementType.DataPoint, PointIndex = i, Series = s, ChartArea = area, Object = p };
                }
            return r;
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            PaintTo(e.Graphics, ClientRectangle);
        }

        internal void PaintTo(Graphics g, Rectangle bounds)
        {
            g.FillRectangle(new SolidBrush(BackColor), bounds);
            int top = bounds.Top + 4;
            foreach (var t in Titles)
                if (!string.IsNullOrEmpty(t.Text))
                {
                    var f = t.Font ?? Font;
                    g.DrawString(t.Text, f, Brushes.Black, bounds.Left + 4, top);
                    top += (int)g.MeasureString(t.Text, f).Height + 2;
                }
            plot = Rectangle.FromLTRB(bounds.Left + 50, top + 4, bounds.Right - 10, bounds.Bottom - 24);
            if (plot.Width <= 0 || plot.Height <= 0 || ChartAreas.Count == 0) return;
            var area = ChartAreas[0];
            if (area.BackColor != Color.Transparent) g.FillRectangle(new SolidBrush(area.BackColor), plot);
            g.DrawRectangle(Pens.Black, plot);
            Range(() => area.AxisX, p => p.XValue, out double x0, out double x1);
            Range(() => area.AxisY, p => p.YValues.Length > 0 ? p.YValues[0] : double.NaN, out double y0, out double y1);
            g.DrawString(y1.ToString("G4"), Font, Brushes.Black, bounds.Left + 2, plot.Top);
            g.DrawString(y0.ToString("G4"), Font, Brushes.Black, bounds.Left + 2, plot.Bottom - 12);
            g.DrawString(x0.ToString("G6"), Font, Brushes.Black, plot.Left, plot.Bottom + 2);
            var xs = x1.ToString("G6");
            g.DrawString(xs, Font, Brushes.Black, plot.Right - g.MeasureString(xs, Font).Width, plot.Bottom + 2);
            Color[] palette = { Color.Blue, Color.Green, Color.DarkOrange, Color.Purple, Color.Teal, Color.Brown };
            int n = 0;
            var clip = g.Clip; g.SetClip(plot);
            foreach (var s in Series)
            {
                var color = s.Color.IsEmpty ? palette[n++ % palette.Length] : s.Color;
                var pts = s.Points.Where(p => p.YValues.Length > 0).Select(p => new PointF(
                    plot.Left + (float)((p.XValue - x0) / (x1 - x0) * plot.Width),
                    plot.Bottom - (float)((p.YValues[0] - y0) / (y1 - y0) * plot.Height))).ToArray();
                using (var pen = new Pen(color, Math.Max(1, s.BorderWidth)))
                {
                    if (pts.Length > 1) g.DrawLines(pen, pts);
                    else if (pts.Length == 1) g.DrawEllipse(pen, pts[0].X - 2, pts[0].Y - 2, 4, 4);
                }
            }
            g.Clip = clip;
        }
    }
}
