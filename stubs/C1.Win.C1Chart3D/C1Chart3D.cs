// Stand-in for the ComponentOne 3D chart (C1.Win.C1Chart3D) as the program calls it: a plain
// control that takes the value grid the forms give it (Chart3DDataSetGrid) and draws it simply
// from above as a zoned map, each cell filled with the colour of its contour level; rotation and
// mesh settings are kept, not drawn. Own code, written from the callers.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace C1.Win.C1Chart3D
{
    public enum Chart3DTypeEnum { Surface = 0, Bar = 1, Scatter = 2 }
    public enum ZoneMethodEnum { Contours = 0, Cells = 1 }
    public enum LinePatternEnum { Solid = 0, None = 1 }
    public enum TextRotationEnum { None = 0, vbRotationNone = 0 }

    /// <summary>Values z(i, j) at x = xMin + i * xStep, y = yMin + j * yStep.</summary>
    public class Chart3DDataSetGrid
    {
        internal readonly double X0, Y0, DX, DY;
        internal readonly Array Values;
        public Chart3DDataSetGrid(double xMin, double yMin, double xStep, double yStep, Array values) { X0 = xMin; Y0 = yMin; DX = xStep; DY = yStep; Values = values; }
        public double Hole { get; set; } = double.NaN;
        internal int Columns { get { return Values.Rank == 2 ? Values.GetLength(0) : 0; } }
        internal int Rows { get { return Values.Rank == 2 ? Values.GetLength(1) : 0; } }
        internal double? Z(int i, int j)
        {
            double z = Convert.ToDouble(Values.GetValue(i, j));
            return z == Hole || double.IsNaN(z) ? (double?)null : z;
        }
    }

    public class LineStyle { public Color Color { get; set; } public LinePatternEnum Pattern { get; set; } }
    public class LevelStyle { public LineStyle LineStyle { get; } = new LineStyle(); public Color FillColor { get; set; } = Color.Gray; }
    public class Level { public LevelStyle Style { get; } = new LevelStyle(); }

    public class Contour
    {
        Level[] levels = new Level[0];
        public bool IsContoured { get; set; }
        public bool IsZoned { get; set; }
        public ZoneMethodEnum ZoneMethod { get; set; }
        public int NumLevels
        {
            get { return levels.Length; }
            set { var l = new Level[value]; for (int i = 0; i < value; i++) l[i] = i < levels.Length ? levels[i] : new Level(); levels = l; }
        }
        public Level[] Levels { get { return levels; } }
    }

    public class Elevation { public Color MeshTopColor { get; set; } public Color MeshBottomColor { get; set; } }
    public class Surface { public int ColumnMeshFilter { get; set; } public int RowMeshFilter { get; set; } }

    public class ChartData
    {
        readonly C1Chart3D chart;
        internal ChartData(C1Chart3D chart) { this.chart = chart; }
        public Chart3DDataSetGrid SetGrid { get { return grid; } set { grid = value; chart.Invalidate(); } }
        Chart3DDataSetGrid grid;

        /// <summary>The grid point under a control position, with its value.</summary>
        public bool CoordToDataCoord(int x, int y, ref double xValue, ref double yValue, ref double zValue)
        {
            int i, j;
            // The hit test reads the flat map drawn here, ignoring the rotation in ChartArea.View,
            // and gives the value at a grid node, while the real chart finds the point through its
            // 3D view.
            if (grid == null || !chart.CellAt(x, y, out i, out j)) return false;
            var z = grid.Z(i, j);
            if (z == null) return false;
            xValue = grid.X0 + i * grid.DX; yValue = grid.Y0 + j * grid.DY; zValue = z.Value;
            return true;
        }
    }

    public class ChartGroup
    {
        internal ChartGroup(C1Chart3D chart) { ChartData = new ChartData(chart); }
        public ChartData ChartData { get; }
        public Chart3DTypeEnum ChartType { get; set; }
        public Contour Contour { get; } = new Contour();
        public Elevation Elevation { get; } = new Elevation();
        public Surface Surface { get; } = new Surface();
    }

    public class ChartGroupsCollection
    {
        readonly ChartGroup[] groups;
        internal ChartGroupsCollection(C1Chart3D chart) { groups = new[] { new ChartGroup(chart), new ChartGroup(chart) }; }
        public ChartGroup this[int index] { get { return groups[index]; } }
    }

    public class Axis
    {
        public bool AutoMin { get; set; } = true;
        public bool AutoMax { get; set; } = true;
        public double Min { get; set; }
        public double Max { get; set; }
        public string Text { get; set; } = "";
        public bool AnnoRotated { get; set; }
    }

    public class View3D
    {
        public double RotationX { get; set; }
        public double RotationZ { get; set; }
        public TextRotationEnum TextRotation { get; set; }
        public bool IsInteractive { get; set; }
    }

    public class Area
    {
        public Axis AxisX { get; } = new Axis();
        public Axis AxisY { get; } = new Axis();
        public Axis AxisZ { get; } = new Axis();
        public View3D View { get; } = new View3D();
    }

    public class Title { public bool Visible { get; set; } = true; public string Text { get; set; } = ""; }

    public class C1Chart3D : Control, ISupportInitialize
    {
        public C1Chart3D() { ChartGroups = new ChartGroupsCollection(this); DoubleBuffered = true; SetStyle(ControlStyles.SupportsTransparentBackColor, true); }
        public ChartGroupsCollection ChartGroups { get; }
        public Area ChartArea { get; } = new Area();
        public Title Header { get; } = new Title { Visible = false };
        public Title Footer { get; } = new Title { Visible = false };
        public string PropBag { get; set; }

        Rectangle plot;
        Chart3DDataSetGrid Grid { get { return ChartGroups[0].ChartData.SetGrid; } }

        internal bool CellAt(int x, int y, out int i, out int j)
        {
            i = j = -1;
            var g = Grid;
            if (g == null || g.Columns == 0 || g.Rows == 0 || !plot.Contains(x, y)) return false;
            i = Math.Min(g.Columns - 1, (x - plot.Left) * g.Columns / plot.Width);
            j = Math.Min(g.Rows - 1, (plot.Bottom - 1 - y) * g.Rows / plot.Height);
            return true;
        }

        protected override void OnPaint(PaintEventArgs e) { Draw(e.Graphics, ClientRectangle); }

        /// <summary>Draws the zoned map into a rectangle of any Graphics (screen or printer).</summary>
        public void Draw(Graphics gr, Rectangle bounds)
        {
            plot = new Rectangle(bounds.X + 40, bounds.Y + 20, Math.Max(1, bounds.Width - 50), Math.Max(1, bounds.Height - 50));
            using (var brush = new SolidBrush(ForeColor))
            using (var pen = new Pen(ForeColor))
            {
                if (Header.Visible) gr.DrawString(Header.Text, Font, brush, bounds.X + 2, bounds.Y + 2);
                gr.DrawRectangle(pen, plot);
                // Only the axis titles are drawn. There are no scale annotations, and the axes'
                // Min, Max and AnnoRotated are ignored, unlike the real chart.
                gr.DrawString(ChartArea.AxisX.Text, Font, brush, plot.Left + plot.Width / 2 - 20, plot.Bottom + 2);
                gr.DrawString(ChartArea.AxisY.Text + " / " + ChartArea.AxisZ.Text, Font, brush, bounds.X + 2, plot.Top - 16);
                if (Footer.Visible) gr.DrawString(Footer.Text, Font, brush, bounds.X + 2, bounds.Bottom - 28);
            }
            var g = Grid;
            if (g == null || g.Columns == 0 || g.Rows == 0) return;
            double lo = double.MaxValue, hi = double.MinValue;
            for (int i = 0; i < g.Columns; i++) for (int j = 0; j < g.Rows; j++) { var z = g.Z(i, j); if (z != null) { lo = Math.Min(lo, z.Value); hi = Math.Max(hi, z.Value); } }
            // Levels only give fill colours here: contour lines set by IsContoured and the levels'
            // line styles are never drawn, unlike the real chart.
            var levels = ChartGroups[0].Contour.Levels;
            for (int i = 0; i < g.Columns; i++)
                for (int j = 0; j < g.Rows; j++)
                {
                    var z = g.Z(i, j);
                    if (z == null) continue;
                    Color c = Color.SteelBlue;
                    // ZoneMethod is ignored: each cell is filled with one level's colour, while
                    // the real chart zones along the contours unless ZoneMethod is Cells.
                    if (levels.Length > 0) c = levels[hi > lo ? (int)Math.Min(levels.Length - 1, (z.Value - lo) / (hi - lo) * levels.Length) : 0].Style.FillColor;
                    using (var b = new SolidBrush(c))
                        gr.FillRectangle(b, plot.Left + i * plot.Width / g.Columns, plot.Bottom - (j + 1) * plot.Height / g.Rows, plot.Width / g.Columns + 1, plot.Height / g.Rows + 1);
                }
        }

        public void BeginInit() { }
        public void EndInit() { }
    }
}
