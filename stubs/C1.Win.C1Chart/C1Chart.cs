// Stand-in for the ComponentOne 2D chart (C1.Win.C1Chart) as the program calls it: a plain
// control that takes the series the forms give it (X and Y arrays, symbol, line and fill
// colours) and draws them simply as points, lines or bars on scaled axes, with axis titles and
// a footer. Own code, written from the callers; the PropBag layout is kept, not read.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace C1.Win.C1Chart
{
    public enum LinePatternEnum { Solid = 0, Dash = 1, Dot = 2, DashDot = 3, DashDotDot = 4, None = 5 }
    public enum SymbolShapeEnum { None = 0, Dot = 1, Box = 2, Tri = 3, Diamond = 4, Star = 5, VerticalLine = 6, HorizontalLine = 7, Cross = 8, Circle = 9, Square = 10 }
    public enum CoordinateFocusEnum { XandYCoord = 0, XCoord = 1, YCoord = 2 }

    public class SymbolStyle { public Color Color { get; set; } = Color.Black; public SymbolShapeEnum Shape { get; set; } = SymbolShapeEnum.Dot; public int Size { get; set; } = 5; }
    public class LineStyle { public Color Color { get; set; } = Color.Black; public LinePatternEnum Pattern { get; set; } = LinePatternEnum.Solid; }
    public class FillStyle { public Color Color1 { get; set; } = Color.Empty; }

    public class ChartDataArray
    {
        internal double[] Values = new double[0];
        /// <summary>Takes a copy of an array of numbers.</summary>
        public void CopyDataIn(object data) { Values = ((IEnumerable)data).Cast<object>().Select(Convert.ToDouble).ToArray(); }
    }

    public class ChartDataSeries
    {
        public ChartDataArray X { get; } = new ChartDataArray();
        public ChartDataArray Y { get; } = new ChartDataArray();
        public SymbolStyle SymbolStyle { get; } = new SymbolStyle();
        public LineStyle LineStyle { get; } = new LineStyle();
        public FillStyle FillStyle { get; } = new FillStyle();
        internal int Count { get { return Math.Min(X.Values.Length, Y.Values.Length); } }
    }

    public class ChartDataSeriesCollection : IEnumerable<ChartDataSeries>
    {
        readonly List<ChartDataSeries> list = new List<ChartDataSeries>();
        public ChartDataSeries AddNewSeries() { var s = new ChartDataSeries(); list.Add(s); return s; }
        public void Clear() { list.Clear(); }
        public int Count { get { return list.Count; } }
        public ChartDataSeries this[int index] { get { return list[index]; } }
        public IEnumerator<ChartDataSeries> GetEnumerator() { return list.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return list.GetEnumerator(); }
    }

    public class ChartData { public ChartDataSeriesCollection SeriesList { get; } = new ChartDataSeriesCollection(); }

    public class ChartGroup
    {
        readonly C1Chart chart;
        internal ChartGroup(C1Chart chart) { this.chart = chart; }
        public ChartData ChartData { get; } = new ChartData();

        /// <summary>The data point nearest to a control position (in Y distance for YCoord), with its pixel distance.</summary>
        public bool CoordToDataIndex(int x, int y, CoordinateFocusEnum focus, ref int series, ref int point, ref int distance)
        {
            double best = double.MaxValue; bool found = false;
            for (int s = 0; s < ChartData.SeriesList.Count; s++)
            {
                var ser = ChartData.SeriesList[s];
                for (int i = 0; i < ser.Count; i++)
                {
                    var p = chart.ToPixel(ser.X.Values[i], ser.Y.Values[i]);
                    double dx = p.X - x, dy = p.Y - y;
                    double d = focus == CoordinateFocusEnum.YCoord ? Math.Abs(dy) + (Math.Abs(dx) > 3 ? 1e6 : 0) : focus == CoordinateFocusEnum.XCoord ? Math.Abs(dx) : Math.Sqrt(dx * dx + dy * dy);
                    if (d < best) { best = d; series = s; point = i; found = true; }
                }
            }
            distance = found ? (int)Math.Min(best, int.MaxValue) : int.MaxValue;
            return found && best < 1e6;
        }
    }

    public class ChartGroupsCollection
    {
        readonly ChartGroup[] groups;
        internal ChartGroupsCollection(C1Chart chart) { groups = new[] { new ChartGroup(chart), new ChartGroup(chart) }; }
        public ChartGroup this[int index] { get { return groups[index]; } }
    }

    public class Axis
    {
        public bool AutoMin { get; set; } = true;
        public bool AutoMax { get; set; } = true;
        public double Min { get; set; }
        public double Max { get; set; }
        public string Text { get; set; } = "";
    }

    public class Area { public Axis AxisX { get; } = new Axis(); public Axis AxisY { get; } = new Axis(); }
    public class Title { public bool Visible { get; set; } = true; public string Text { get; set; } = ""; }

    public class C1Chart : Control, ISupportInitialize
    {
        public C1Chart() { ChartGroups = new ChartGroupsCollection(this); DoubleBuffered = true; SetStyle(ControlStyles.SupportsTransparentBackColor, true); }
        public ChartGroupsCollection ChartGroups { get; }
        public Area ChartArea { get; } = new Area();
        public Title Header { get; } = new Title { Visible = false };
        public Title Footer { get; } = new Title { Visible = false };
        /// <summary>
        /// This stub only keeps PropBag; the real control loads its stored settings from it.
        /// </summary>
        public string PropBag { get; set; }

        RectangleF plot;
        double x0, x1, y0, y1;

        IEnumerable<ChartDataSeries> AllSeries { get { return ChartGroups[0].ChartData.SeriesList.Concat(ChartGroups[1].ChartData.SeriesList); } }

        void Scale(Rectangle bounds)
        {
            plot = new RectangleF(bounds.X + 40, bounds.Y + 20, Math.Max(1, bounds.Width - 50), Math.Max(1, bounds.Height - 50));
            var xs = AllSeries.SelectMany(s => s.X.Values.Take(s.Count)).ToList();
            var ys = AllSeries.SelectMany(s => s.Y.Values.Take(s.Count)).ToList();
            x0 = ChartArea.AxisX.AutoMin ? (xs.Count > 0 ? xs.Min() : 0) : ChartArea.AxisX.Min;
            x1 = ChartArea.AxisX.AutoMax ? (xs.Count > 0 ? xs.Max() : 1) : ChartArea.AxisX.Max;
            y0 = ChartArea.AxisY.AutoMin ? Math.Min(0, ys.Count > 0 ? ys.Min() : 0) : ChartArea.AxisY.Min;
            y1 = ChartArea.AxisY.AutoMax ? (ys.Count > 0 ? ys.Max() : 1) : ChartArea.AxisY.Max;
            if (x1 <= x0) x1 = x0 + 1;
            if (y1 <= y0) y1 = y0 + 1;
        }

        /// <summary>
        /// Points are mapped through the rectangle of the last Draw. After drawing to a printer,
        /// hit tests in CoordToDataIndex use that rectangle until the next paint, while the real
        /// chart hit-tests against its on-screen layout.
        /// </summary>
        internal PointF ToPixel(double x, double y)
        {
            if (plot.Width == 0) Scale(ClientRectangle);
            return new PointF((float)(plot.Left + (x - x0) / (x1 - x0) * plot.Width), (float)(plot.Bottom - (y - y0) / (y1 - y0) * plot.Height));
        }

        protected override void OnPaint(PaintEventArgs e) { Draw(e.Graphics, ClientRectangle); }

        /// <summary>Draws the chart into a rectangle of any Graphics (screen or printer).</summary>
        public void Draw(Graphics g, Rectangle bounds)
        {
            Scale(bounds);
            using (var axisPen = new Pen(ForeColor))
            using (var brush = new SolidBrush(ForeColor))
            {
                if (Header.Visible) g.DrawString(Header.Text, Font, brush, bounds.X + 2, bounds.Y + 2);
                g.DrawRectangle(axisPen, plot.X, plot.Y, plot.Width, plot.Height);
                // Only the two ends of each axis are labelled, with no tick marks or grid lines,
                // where the real chart annotates the axes along their length.
                g.DrawString(x0.ToString("G4"), Font, brush, plot.Left, plot.Bottom + 2);
                g.DrawString(x1.ToString("G4"), Font, brush, plot.Right - 30, plot.Bottom + 2);
                g.DrawString(y0.ToString("G4"), Font, brush, bounds.X + 2, plot.Bottom - 10);
                g.DrawString(y1.ToString("G4"), Font, brush, bounds.X + 2, plot.Top);
                g.DrawString(ChartArea.AxisX.Text, Font, brush, plot.Left + plot.Width / 2 - 20, plot.Bottom + 14);
                g.DrawString(ChartArea.AxisY.Text, Font, brush, bounds.X + 2, plot.Top - 16);
                if (Footer.Visible) g.DrawString(Footer.Text, Font, brush, bounds.X + 2, bounds.Bottom - 14);
            }
            var clip = g.Clip; g.SetClip(plot);
            foreach (var s in AllSeries)
            {
                var pts = Enumerable.Range(0, s.Count).Select(i => ToPixel(s.X.Values[i], s.Y.Values[i])).ToArray();
                if (!s.FillStyle.Color1.IsEmpty)
                    using (var fill = new SolidBrush(s.FillStyle.Color1))
                        foreach (var p in pts) { var z = ToPixel(0, 0); g.FillRectangle(fill, p.X - 4, Math.Min(p.Y, z.Y), 8, Math.Abs(z.Y - p.Y)); }
                // Every pattern but None is drawn as a solid line here, unlike the real chart,
                // which draws the dashes and dots.
                if (s.LineStyle.Pattern != LinePatternEnum.None && pts.Length > 1)
                    using (var pen = new Pen(s.LineStyle.Color)) g.DrawLines(pen, pts);
                if (s.SymbolStyle.Shape != SymbolShapeEnum.None)
                    using (var sym = new SolidBrush(s.SymbolStyle.Color))
                    using (var pen = new Pen(s.SymbolStyle.Color))
                        foreach (var p in pts)
                        {
                            float r = s.SymbolStyle.Size / 2f;
                            // Only VerticalLine keeps its shape; every other shape (Box, Tri, Star
                            // and the rest) is drawn as a filled circle, unlike the real chart.
                            if (s.SymbolStyle.Shape == SymbolShapeEnum.VerticalLine) g.DrawLine(pen, p.X, p.Y - r, p.X, p.Y + r);
                            else g.FillEllipse(sym, p.X - r, p.Y - r, 2 * r, 2 * r);
                        }
            }
            g.Clip = clip;
        }

        public void BeginInit() { }
        public void EndInit() { }
    }
}
