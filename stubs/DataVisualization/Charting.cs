// Stand-in for System.Windows.Forms.DataVisualization.Charting (MSChart), written from the
// calls Rendalor makes: it holds chart areas, series, points, axes, titles and legends as
// the code sets and reads them, and paints them (background, grid, axis labels and titles, each
// series' points joined as lines, point markers and labels, legend), again whenever one changes.
// Members nobody calls are absent.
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
        internal Chart Owner;
        // A value the chart paints was changed: paint again.
        internal void Changed() { Owner?.Invalidate(); }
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
        protected override void InsertItem(int index, T item) { item.Owner = Owner; base.InsertItem(index, item); Owner?.Invalidate(); }
        protected override void RemoveItem(int index) { base.RemoveItem(index); Owner?.Invalidate(); }
        protected override void ClearItems() { base.ClearItems(); Owner?.Invalidate(); }
    }

    public class Grid { public Color LineColor { get; set; } public ChartDashStyle LineDashStyle { get; set; } }
    public class LabelStyle { public Font Font { get; set; } public string Format { get; set; } }
    public class AxisScrollBar { public bool IsPositionedInside { get; set; } }

    public class AxisScaleView
    {
        public bool Zoomable { get; set; } = true;
        /// <summary>
        /// Does nothing in this stub. In MSChart it undoes the given number of zoom steps on the
        /// axis, and nothing here zooms anyway.
        /// </summary>
        public void ZoomReset(int numberOfViews) { }
    }

    public class Axis
    {
        /// <summary>
        /// The auto-fit settings are kept but never used, and labels are drawn in LabelStyle.Font
        /// or the chart font. MSChart shrinks the label font within these sizes to make the labels
        /// fit.
        /// </summary>
        public bool IsLabelAutoFit { get; set; } = true;
        public bool IsStartedFromZero { get; set; } = true;
        public int LabelAutoFitMaxFontSize { get; set; } = 10;
        public int LabelAutoFitMinFontSize { get; set; } = 6;
        public LabelStyle LabelStyle { get; set; } = new LabelStyle();
        public Grid MajorGrid { get; set; } = new Grid();
        internal ChartArea Area;
        private double minimum = double.NaN, maximum = double.NaN;
        private string title = "";
        private bool isLogarithmic;
        public double Minimum { get => minimum; set { minimum = value; Area?.Changed(); } }
        public double Maximum { get => maximum; set { maximum = value; Area?.Changed(); } }
        public string Title { get => title; set { title = value; Area?.Changed(); } }
        public bool IsLogarithmic { get => isLogarithmic; set { isLogarithmic = value; Area?.Changed(); } }
        // A value on the axis's scale (base-10 logarithm on a logarithmic axis) and back.
        internal double Scale(double v) { return IsLogarithmic ? (v > 0 ? Math.Log10(v) : double.NaN) : v; }
        internal double Unscale(double v) { return IsLogarithmic ? Math.Pow(10, v) : v; }
        public AxisScaleView ScaleView { get; } = new AxisScaleView();
        public AxisScrollBar ScrollBar { get; } = new AxisScrollBar();
    }

    public class Cursor
    {
        public Color LineColor { get; set; } = Color.Red;
        public ChartDashStyle LineDashStyle { get; set; } = ChartDashStyle.Solid;
        /// <summary>
        /// Stored only: this stub draws no cursor line and offers no mouse selection, unlike
        /// MSChart, which does both when these flags are set.
        /// </summary>
        public bool IsUserEnabled { get; set; }
        public bool IsUserSelectionEnabled { get; set; }
    }

    public class ChartArea : ChartNamedElement
    {
        public ChartArea() { AxisX.Area = this; AxisY.Area = this; }
        public ChartArea(string name) : this() { Name = name; }
        public Axis AxisX { get; } = new Axis();
        public Axis AxisY { get; } = new Axis();
        public Cursor CursorX { get; } = new Cursor();
        public Cursor CursorY { get; } = new Cursor();
        public Color BackColor { get; set; } = Color.Transparent;
        public ChartDashStyle BorderDashStyle { get; set; }
    }

    public class Legend : ChartNamedElement
    {
        public Legend() { }
        private bool enabled = true;
        public bool Enabled { get => enabled; set { enabled = value; Changed(); } }
        public Color BackColor { get; set; }
        public Color BorderColor { get; set; }
    }

    public class Title : ChartNamedElement
    {
        public Title() { }
        private string text = "";
        public string Text { get => text; set { text = value; Changed(); } }
        public Font Font { get; set; }
    }

    public class DataPoint
    {
        public DataPoint() { YValues = new double[] { 0 }; }
        public double XValue { get; set; }
        public double[] YValues { get; set; }
        /// <summary>
        /// Stored only: the stub never shows it, while MSChart pops it up when the mouse rests on
        /// the point.
        /// </summary>
        public string ToolTip { get; set; } = "";
        internal Series Series;
        private string label = "";
        private MarkerStyle markerStyle;
        private int markerSize = 5;
        private Color markerColor = Color.Empty, markerBorderColor = Color.Empty;
        public string Label { get => label; set { label = value; Series?.Changed(); } }
        public MarkerStyle MarkerStyle { get => markerStyle; set { markerStyle = value; Series?.Changed(); } }
        public int MarkerSize { get => markerSize; set { markerSize = value; Series?.Changed(); } }
        public Color MarkerColor { get => markerColor; set { markerColor = value; Series?.Changed(); } }
        public Color MarkerBorderColor { get => markerBorderColor; set { markerBorderColor = value; Series?.Changed(); } }
    }

    public class DataPointCollection : Collection<DataPoint>
    {
        internal Series Owner;
        public int AddXY(object xValue, params object[] yValue)
        {
            var p = new DataPoint();
            // A string X is dropped. The point gets its 1-based position as X (the third point
            // added gets 3) and no axis label, whereas MSChart keeps the text as the point's axis
            // label.
            if (xValue is string) p.XValue = Count + 1;
            else p.XValue = Convert.ToDouble(xValue);
            p.YValues = yValue.Select(v => Convert.ToDouble(v)).ToArray();
            Add(p);
            return Count - 1;
        }
        public DataPoint FindMaxByValue() { return this.OrderByDescending(p => p.YValues[0]).FirstOrDefault(); }
        public DataPoint FindMinByValue() { return this.OrderBy(p => p.YValues[0]).FirstOrDefault(); }
        protected override void InsertItem(int index, DataPoint item) { item.Series = Owner; base.InsertItem(index, item); Owner?.Changed(); }
        protected override void ClearItems() { base.ClearItems(); Owner?.Changed(); }
    }

    public class Series : ChartNamedElement
    {
        public Series() { Points = new DataPointCollection { Owner = this }; }
        public Series(string name) : this() { Name = name; }
        public DataPointCollection Points { get; private set; }
        private SeriesChartType chartType = SeriesChartType.Column;
        private Color color = Color.Empty;
        private int borderWidth = 1;
        public SeriesChartType ChartType { get => chartType; set { chartType = value; Changed(); } }
        public string ChartArea { get; set; } = "";
        public string Legend { get; set; } = "";
        public Color Color { get => color; set { color = value; Changed(); } }
        public int BorderWidth { get => borderWidth; set { borderWidth = value; Changed(); } }
    }

    public class ChartAreaCollection : ChartNamedElementCollection<ChartArea> { }
    public class LegendCollection : ChartNamedElementCollection<Legend> { }
    public class TitleCollection : ChartNamedElementCollection<Title> { }
    public class SeriesCollection : ChartNamedElementCollection<Series> { public Series Add(string name) { var s = new Series(name); Add(s); return s; } }

    public class HitTestResult
    {
        public ChartElementType ChartElementType { get; internal set; }
        public int PointIndex { get; internal set; } = -1;
        public Series Series { get; internal set; }
    }

    public class PrintingManager
    {
        private readonly Chart chart;
        internal PrintingManager(Chart chart) { this.chart = chart; PrintDocument = new PrintDocument(); }
        public PrintDocument PrintDocument { get; set; }
        /// <summary>
        /// No PrintPage handler is attached in this stub, so the preview shows the chart only if
        /// the caller draws it, for instance through PrintPaint. MSChart's manager prints the chart
        /// by itself.
        /// </summary>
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
        public void BeginInit() { }
        public void EndInit() { Invalidate(); }

        /// <summary>
        /// Emf, EmfDual and EmfPlus fall back to PNG here, as Png itself does, while MSChart writes
        /// those as vector metafiles.
        /// </summary>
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
        private double px0, px1, py0, py1;

        private IEnumerable<DataPoint> AllPoints => Series.SelectMany(s => s.Points).Where(p => p.YValues.Length > 0);

        // The axis range: the Minimum/Maximum the code set, otherwise the data's.
        private void Range(Axis axis, Func<DataPoint, double> value, out double min, out double max)
        {
            var vals = AllPoints.Select(value).Select(axis.Scale).Where(v => !double.IsNaN(v) && !double.IsInfinity(v)).ToList();
            min = vals.Count > 0 ? vals.Min() : 0; max = vals.Count > 0 ? vals.Max() : 1;
            if (vals.Count > 0 && axis.IsStartedFromZero && !axis.IsLogarithmic) { min = Math.Min(min, 0); max = Math.Max(max, 0); }
            if (!double.IsNaN(axis.Scale(axis.Minimum))) min = axis.Scale(axis.Minimum);
            if (!double.IsNaN(axis.Scale(axis.Maximum))) max = axis.Scale(axis.Maximum);
            if (max <= min) { max = min + 1; }
        }

        private Axis xAxis = new Axis(), yAxis = new Axis();

        // A data point's place in the plot; x and y are in the axes' own values.
        private PointF ToScreen(double x, double y)
        {
            x = xAxis.Scale(x); y = yAxis.Scale(y);
            return new PointF(plot.Left + (float)((x - px0) / (px1 - px0) * plot.Width),
                              plot.Bottom - (float)((y - py0) / (py1 - py0) * plot.Height));
        }

        public HitTestResult HitTest(int x, int y)
        {
            var r = new HitTestResult { ChartElementType = ChartElementType.Nothing };
            // Only DataPoint, PlottingArea, AxisLabels or Nothing come back here, with a 4-pixel
            // reach around each point, and all of it rests on the layout of the last paint.
            // MSChart also reports titles, legend items, gridlines and more.
            if (ChartAreas.Count == 0 || plot.Width <= 0) return r;
            foreach (var s in Series)
                for (int i = 0; i < s.Points.Count; i++)
                {
                    var p = s.Points[i];
                    if (p.YValues.Length == 0) continue;
                    var sp = ToScreen(p.XValue, p.YValues[0]);
                    if (float.IsNaN(sp.X) || float.IsNaN(sp.Y)) continue;
                    if (Math.Abs(sp.X - x) <= 4 && Math.Abs(sp.Y - y) <= 4)
                        return new HitTestResult { ChartElementType = ChartElementType.DataPoint, PointIndex = i, Series = s };
                }
            if (plot.Contains(x, y)) r.ChartElementType = ChartElementType.PlottingArea;
            else if (x < plot.Left && y >= plot.Top && y <= plot.Bottom) r.ChartElementType = ChartElementType.AxisLabels;
            else if (y > plot.Bottom && x >= plot.Left && x <= plot.Right) r.ChartElementType = ChartElementType.AxisLabels;
            return r;
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            PaintTo(e.Graphics, ClientRectangle);
        }

        private static string Label(Axis axis, double v)
        {
            var f = axis.LabelStyle.Format;
            if (!string.IsNullOrEmpty(f))
            {
                try { return f.StartsWith("{") && f.EndsWith("}") ? v.ToString(f.Substring(1, f.Length - 2)) : v.ToString(f); }
                catch (FormatException) { }
            }
            return v.ToString("G6");
        }

        private static Pen GridPen(Grid grid)
        {
            var pen = new Pen(grid.LineColor.IsEmpty ? Color.Black : grid.LineColor);
            switch (grid.LineDashStyle)
            {
                case ChartDashStyle.Dash: pen.DashStyle = System.Drawing.Drawing2D.DashStyle.Dash; break;
                case ChartDashStyle.DashDot: pen.DashStyle = System.Drawing.Drawing2D.DashStyle.DashDot; break;
                case ChartDashStyle.DashDotDot: pen.DashStyle = System.Drawing.Drawing2D.DashStyle.DashDotDot; break;
                case ChartDashStyle.Dot: pen.DashStyle = System.Drawing.Drawing2D.DashStyle.Dot; break;
            }
            return pen;
        }

        private static void DrawMarker(Graphics g, MarkerStyle style, PointF c, int size, Color fill, Color border)
        {
            float h = Math.Max(size, 3);
            var r = new RectangleF(c.X - h, c.Y - h, 2 * h, 2 * h);
            PointF[] shape;
            switch (style)
            {
                case MarkerStyle.Circle: using (var b = new SolidBrush(fill)) g.FillEllipse(b, r); using (var p = new Pen(border)) g.DrawEllipse(p, r); return;
                case MarkerStyle.Square: using (var b = new SolidBrush(fill)) g.FillRectangle(b, r); using (var p = new Pen(border)) g.DrawRectangle(p, r.X, r.Y, r.Width, r.Height); return;
                case MarkerStyle.Triangle: shape = new[] { new PointF(c.X, c.Y - h), new PointF(c.X + h, c.Y + h), new PointF(c.X - h, c.Y + h) }; break;
                default: shape = new[] { new PointF(c.X, c.Y - h), new PointF(c.X + h, c.Y), new PointF(c.X, c.Y + h), new PointF(c.X - h, c.Y) }; break;
            }
            using (var b = new SolidBrush(fill)) g.FillPolygon(b, shape);
            using (var p = new Pen(border)) g.DrawPolygon(p, shape);
        }

        internal void PaintTo(Graphics g, Rectangle bounds)
        {
            if (bounds.Width <= 0 || bounds.Height <= 0) return;
            // Only TopBottom and LeftRight blend the two colours. The other gradient styles fill
            // plain BackColor here, while MSChart draws each of them.
            if (BackGradientStyle == GradientStyle.TopBottom || BackGradientStyle == GradientStyle.LeftRight)
                using (var b = new System.Drawing.Drawing2D.LinearGradientBrush(bounds, BackColor, BackSecondaryColor.IsEmpty ? BackColor : BackSecondaryColor,
                    BackGradientStyle == GradientStyle.TopBottom ? 90f : 0f))
                    g.FillRectangle(b, bounds);
            else using (var b = new SolidBrush(BackColor)) g.FillRectangle(b, bounds);

            int top = bounds.Top + 4;
            foreach (var t in Titles)
                if (!string.IsNullOrEmpty(t.Text))
                {
                    var f = t.Font ?? Font;
                    var size = g.MeasureString(t.Text, f);
                    g.DrawString(t.Text, f, Brushes.Black, bounds.Left + (bounds.Width - size.Width) / 2, top);
                    top += (int)size.Height + 2;
                }
            if (ChartAreas.Count == 0) return;
            // Only the first chart area is drawn and every series goes into it. Series.ChartArea
            // is never read, unlike MSChart, which places each series in the area it names.
            var area = ChartAreas[0];
            var xFont = area.AxisX.LabelStyle.Font ?? Font;
            var yFont = area.AxisY.LabelStyle.Font ?? Font;
            xAxis = area.AxisX; yAxis = area.AxisY;
            Range(xAxis, p => p.XValue, out px0, out px1);
            Range(yAxis, p => p.YValues[0], out py0, out py1);
            // The axis always gets five equal steps between the range ends, so labels land on
            // uneven numbers (a range of 0 to 7 gives 1.4, 2.8, 4.2 and so on), whereas MSChart
            // picks rounded intervals.
            const int divisions = 5;
            float yLabelWidth = Enumerable.Range(0, divisions + 1).Select(i => g.MeasureString(Label(yAxis, yAxis.Unscale(py0 + (py1 - py0) * i / divisions)), yFont).Width).Max();
            float yTitleWidth = string.IsNullOrEmpty(yAxis.Title) ? 0 : g.MeasureString(yAxis.Title, Font).Height + 4;
            float xTitleHeight = string.IsNullOrEmpty(xAxis.Title) ? 0 : g.MeasureString(xAxis.Title, Font).Height + 2;

            // Legend on the right, listing the series shown in it.
            var legend = Legends.Count > 0 && Legends[0].Enabled ? Series.Where(s => s.Points.Count > 0).ToList() : new List<Series>();
            float legendWidth = legend.Count == 0 ? 0 : legend.Max(s => g.MeasureString(s.Name ?? "", Font).Width) + 30;

            plot = Rectangle.FromLTRB(bounds.Left + (int)(yTitleWidth + yLabelWidth) + 8, top + 6, bounds.Right - 14 - (int)legendWidth,
                bounds.Bottom - (int)(g.MeasureString("0", xFont).Height + xTitleHeight) - 8);
            if (plot.Width <= 0 || plot.Height <= 0) return;
            if (area.BackColor != Color.Transparent && !area.BackColor.IsEmpty) using (var b = new SolidBrush(area.BackColor)) g.FillRectangle(b, plot);

            // Grid lines and axis labels at even divisions of each axis.
            using (var xGrid = GridPen(area.AxisX.MajorGrid))
            using (var yGrid = GridPen(area.AxisY.MajorGrid))
                for (int i = 0; i <= divisions; i++)
                {
                    double xv = xAxis.Unscale(px0 + (px1 - px0) * i / divisions), yv = yAxis.Unscale(py0 + (py1 - py0) * i / divisions);
                    var sx = ToScreen(xv, yAxis.Unscale(py0)).X; var sy = ToScreen(xAxis.Unscale(px0), yv).Y;
                    g.DrawLine(xGrid, sx, plot.Top, sx, plot.Bottom);
                    g.DrawLine(yGrid, plot.Left, sy, plot.Right, sy);
                    var xl = Label(area.AxisX, xv); var xs = g.MeasureString(xl, xFont);
                    g.DrawString(xl, xFont, Brushes.Black, Math.Min(Math.Max(sx - xs.Width / 2, bounds.Left), bounds.Right - xs.Width), plot.Bottom + 3);
                    var yl = Label(area.AxisY, yv); var ys = g.MeasureString(yl, yFont);
                    g.DrawString(yl, yFont, Brushes.Black, plot.Left - ys.Width - 3, sy - ys.Height / 2);
                }
            g.DrawRectangle(Pens.Black, plot);
            if (xTitleHeight > 0)
            {
                var size = g.MeasureString(xAxis.Title, Font);
                g.DrawString(xAxis.Title, Font, Brushes.Black, plot.Left + (plot.Width - size.Width) / 2, bounds.Bottom - size.Height - 2);
            }
            if (yTitleWidth > 0)
            {
                var size = g.MeasureString(yAxis.Title, Font);
                var state = g.Save();
                g.TranslateTransform(bounds.Left + 2, plot.Top + (plot.Height + size.Width) / 2);
                g.RotateTransform(-90);
                g.DrawString(yAxis.Title, Font, Brushes.Black, 0, 0);
                g.Restore(state);
            }

            Color[] palette = { Color.Blue, Color.Green, Color.DarkOrange, Color.Purple, Color.Teal, Color.Brown };
            var colours = new Dictionary<Series, Color>();
            int n = 0;
            var clip = g.Clip;
            g.SetClip(Rectangle.Inflate(plot, 1, 1));
            foreach (var s in Series)
            {
                var color = s.Color.IsEmpty ? palette[n++ % palette.Length] : s.Color;
                colours[s] = color;
                var pts = s.Points.Where(p => p.YValues.Length > 0).Select(p => ToScreen(p.XValue, p.YValues[0])).Where(p => !float.IsNaN(p.X) && !float.IsNaN(p.Y)).ToArray();
                using (var pen = new Pen(color, Math.Max(1, s.BorderWidth)))
                {
                    // Every type but Point and FastPoint is drawn as straight joined lines, so
                    // Column (the default), Bar, Bubble and Spline series look like a Line series
                    // here, unlike MSChart.
                    if (s.ChartType == SeriesChartType.Point || s.ChartType == SeriesChartType.FastPoint || pts.Length == 1)
                        foreach (var p in pts) g.DrawEllipse(pen, p.X - 2, p.Y - 2, 4, 4);
                    else if (pts.Length > 1) g.DrawLines(pen, pts);
                }
            }
            g.Clip = clip;

            // Markers and labels the code set on single points ("#VALX"/"#VALY" stand for the point's values).
            foreach (var s in Series)
                foreach (var p in s.Points.Where(p => p.YValues.Length > 0))
                {
                    var c = ToScreen(p.XValue, p.YValues[0]);
                    if (float.IsNaN(c.X) || float.IsNaN(c.Y) || !plot.Contains(Point.Round(c))) continue;
                    if (p.MarkerStyle != MarkerStyle.None)
                        DrawMarker(g, p.MarkerStyle, c, p.MarkerSize, p.MarkerColor.IsEmpty ? colours[s] : p.MarkerColor, p.MarkerBorderColor.IsEmpty ? colours[s] : p.MarkerBorderColor);
                    if (!string.IsNullOrEmpty(p.Label))
                    {
                        // Only these two keywords are replaced, while MSChart also expands others
                        // such as #SERIESNAME.
                        var text = p.Label.Replace("#VALX", p.XValue.ToString("G6")).Replace("#VALY", p.YValues[0].ToString("G6"));
                        var size = g.MeasureString(text, Font);
                        g.DrawString(text, Font, Brushes.Black, Math.Min(c.X + 4, plot.Right - size.Width), Math.Max(c.Y - size.Height - 4, plot.Top));
                    }
                }

            float ly = plot.Top;
            foreach (var s in legend)
            {
                using (var pen = new Pen(colours[s], 2)) g.DrawLine(pen, plot.Right + 8, ly + 7, plot.Right + 22, ly + 7);
                g.DrawString(s.Name ?? "", Font, Brushes.Black, plot.Right + 24, ly);
                ly += g.MeasureString("X", Font).Height + 2;
            }
        }
    }
}
