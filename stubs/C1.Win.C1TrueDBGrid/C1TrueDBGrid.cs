// Stand-in for the ComponentOne True DBGrid (C1.Win.C1TrueDBGrid) as the program calls it: a
// UserControl around a WinForms DataGridView that shows and edits the bound list and raises the
// grid events the forms handle. Own code, written from the callers. Layout settings that only the
// original draws (print/preview info, images, PropBag layouts, borders) are kept, not drawn.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace C1.Win.C1TrueDBGrid
{
    public enum MarqueeEnum { DottedCellBorder = 0, SolidCellBorder = 1, HighlightCell = 2, HighlightRow = 3, HighlightRowRaiseCell = 4, NoMarquee = 5 }
    public enum MultiSelectEnum { None = 0, Simple = 1, Extended = 2 }
    public enum FlatModeEnum { Standard = 0, Flat = 1, Popup = 2, System = 3 }
    public enum RowSizingEnum { None = 0, AllRows = 1, IndividualRows = 2 }
    public enum LineStyleEnum { None = 0, Single = 1, Double = 2, Raised = 3, Inset = 4 }
    public enum SortDirEnum { None = 0, Ascending = 1, Descending = 2 }
    public enum BorderTypeEnum { None = 0, Flat = 1, Raised = 2, Inset = 3 }

    public class CancelEventArgs : EventArgs { public bool Cancel { get; set; } }
    public class RowColChangeEventArgs : EventArgs
    {
        public RowColChangeEventArgs(int lastRow, int lastCol) { LastRow = lastRow; LastCol = lastCol; }
        public int LastRow { get; }
        public int LastCol { get; }
    }
    public class FormatTextEventArgs : EventArgs
    {
        internal FormatTextEventArgs(C1DataColumn column, int row, string value) { Column = column; Row = row; Value = value; }
        public C1DataColumn Column { get; }
        public int Row { get; }
        public string Value { get; set; }
    }
    public class FilterEventArgs : EventArgs { }
    public class ColEventArgs : EventArgs
    {
        internal ColEventArgs(C1DisplayColumn column) { Column = column; }
        public C1DisplayColumn Column { get; }
    }
    public class BeforeColUpdateEventArgs : ColEventArgs
    {
        internal BeforeColUpdateEventArgs(C1DisplayColumn column, object oldValue) : base(column) { OldValue = oldValue; }
        public object OldValue { get; }
        public bool Cancel { get; set; }
    }
    public class FetchCellStyleEventArgs : EventArgs
    {
        internal FetchCellStyleEventArgs(int row, C1DisplayColumn column, Style style) { Row = row; Column = column; CellStyle = style; }
        public int Row { get; }
        public C1DisplayColumn Column { get; }
        public Style CellStyle { get; }
    }
    public delegate void CancelEventHandler(object sender, CancelEventArgs e);
    public delegate void RowColChangeEventHandler(object sender, RowColChangeEventArgs e);
    public delegate void FormatTextEventHandler(object sender, FormatTextEventArgs e);
    public delegate void FilterEventHandler(object sender, FilterEventArgs e);
    public delegate void ColEventHandler(object sender, ColEventArgs e);
    public delegate void BeforeColUpdateEventHandler(object sender, BeforeColUpdateEventArgs e);
    public delegate void FetchCellStyleEventHandler(object sender, FetchCellStyleEventArgs e);

    public class Style
    {
        public Color BackColor { get; set; }
        public Color ForeColor { get; set; }
        /// <summary>0..255: how much of BackColor covers the grid's white.</summary>
        public int Alpha { get; set; } = 255;
        public Borders Borders { get; } = new Borders();
    }
    public class Borders
    {
        public BorderTypeEnum BorderType { get; set; }
        public int Bottom { get; set; }
        public int Left { get; set; }
        public int Right { get; set; }
        public int Top { get; set; }
        public Color Color { get; set; }
    }
    public class GridLines { public Color Color { get; set; } public LineStyleEnum Style { get; set; } }
    public class PreviewInfo { public Point Location { get; set; } public Size Size { get; set; } public double ZoomFactor { get; set; } }
    public class PrintInfo { public System.Drawing.Printing.PageSettings PageSettings { get; set; } }

    public class C1TrueDBGrid : UserControl, ISupportInitialize
    {
        internal readonly DataGridView View = new DataGridView();
        readonly Label caption = new Label();
        object dataSource;
        string dataMember = "";
        bool rowChanged;
        int lastRow = -1, lastCol = -1;

        public C1TrueDBGrid()
        {
            Columns = new C1DataColumnCollection(this);
            Splits = new SplitCollection(this);
            View.Dock = DockStyle.Fill;
            View.AutoGenerateColumns = false;
            View.AllowUserToAddRows = false;
            View.AllowUserToDeleteRows = false;
            View.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
            View.RowHeadersVisible = true;
            caption.Dock = DockStyle.Top; caption.Visible = false; caption.TextAlign = ContentAlignment.MiddleCenter;
            Controls.Add(View); Controls.Add(caption);
            View.CellFormatting += OnCellFormatting;
            // A Cancel set by a SelChange handler is ignored in this stub, because a fresh
            // argument is made and never read back; in the True DBGrid, setting Cancel in
            // SelChange stops the selection change.
            View.SelectionChanged += (s, e) => SelChange?.Invoke(this, new CancelEventArgs());
            View.CurrentCellChanged += OnCurrentCellChanged;
            View.ColumnHeaderMouseClick += (s, e) => { var c = Display(e.ColumnIndex); if (c != null) HeadClick?.Invoke(this, new ColEventArgs(c)); };
            View.Sorted += (s, e) => AfterSort?.Invoke(this, new FilterEventArgs());
            View.CellValidating += OnCellValidating;
            View.CellValueChanged += (s, e) => { var c = Display(e.ColumnIndex); if (c != null && e.RowIndex >= 0 && View.CurrentCell != null && View.CurrentCell.RowIndex == e.RowIndex && View.CurrentCell.ColumnIndex == e.ColumnIndex) { rowChanged = true; AfterColUpdate?.Invoke(this, new ColEventArgs(c)); } };
            View.CurrentCellDirtyStateChanged += (s, e) => { if (View.CurrentCell is DataGridViewCheckBoxCell && View.IsCurrentCellDirty) View.CommitEdit(DataGridViewDataErrorContexts.Commit); };
            View.RowValidated += (s, e) => { if (rowChanged) { rowChanged = false; AfterUpdate?.Invoke(this, EventArgs.Empty); } };
            View.MouseDown += (s, e) => OnMouseDown(Shift(e));
            View.MouseUp += (s, e) => OnMouseUp(Shift(e));
            View.MouseMove += (s, e) => OnMouseMove(Shift(e));
        }

        MouseEventArgs Shift(MouseEventArgs e) { return new MouseEventArgs(e.Button, e.Clicks, e.X + View.Left, e.Y + View.Top, e.Delta); }

        public event CancelEventHandler SelChange;
        public event RowColChangeEventHandler RowColChange;
        public event FormatTextEventHandler FormatText;
        public event FilterEventHandler AfterSort;
        public event FetchCellStyleEventHandler FetchCellStyle;
        public event ColEventHandler HeadClick;
        public event ColEventHandler AfterColUpdate;
        public event BeforeColUpdateEventHandler BeforeColUpdate;
        public event EventHandler AfterUpdate;

        public C1DataColumnCollection Columns { get; }
        public SplitCollection Splits { get; }
        public SelectedRowCollection SelectedRows { get { return new SelectedRowCollection(this); } }

        // Settings kept for the forms that set them.
        public bool AllowArrows { get; set; } = true;
        public bool AllowFilter { get; set; } = true;
        public bool AllowRowSelect { get; set; } = true;
        public bool AllowColSelect { get; set; } = true;
        public bool AllowColMove { get; set; } = true;
        public bool AllowUpdateOnBlur { get; set; } = true;
        public bool ExtendRightColumn { get; set; }
        public bool GroupByAreaVisible { get; set; }
        public string GroupByCaption { get; set; }
        public bool FetchRowStyles { get; set; }
        public FlatModeEnum FlatStyle { get; set; }
        public MarqueeEnum MarqueeStyle { get; set; }
        public Size SplitDividerSize { get; set; }
        public string PropBag { get; set; }
        public List<Image> Images { get; } = new List<Image>();
        public PreviewInfo PreviewInfo { get; } = new PreviewInfo();
        public PrintInfo PrintInfo { get; } = new PrintInfo();
        public GridLines RowDivider { get; } = new GridLines();

        public bool AllowSort
        {
            get { return allowSort; }
            set { allowSort = value; foreach (DataGridViewColumn c in View.Columns) c.SortMode = value ? DataGridViewColumnSortMode.Automatic : DataGridViewColumnSortMode.NotSortable; }
        }
        bool allowSort = true;
        /// <summary>
        /// IndividualRows is stored as plain resizing on or off, so it reads back as AllRows in
        /// this stub, while the True DBGrid keeps the two sizing modes apart.
        /// </summary>
        public RowSizingEnum AllowRowSizing { get { return View.AllowUserToResizeRows ? RowSizingEnum.AllRows : RowSizingEnum.None; } set { View.AllowUserToResizeRows = value != RowSizingEnum.None; } }
        public bool RecordSelectors { get { return View.RowHeadersVisible; } set { View.RowHeadersVisible = value; } }
        public bool AllowUpdate { get { return !View.ReadOnly; } set { View.ReadOnly = !value; } }
        public bool AllowAddNew { get { return View.AllowUserToAddRows; } set { View.AllowUserToAddRows = value; } }
        public bool AllowDelete { get { return View.AllowUserToDeleteRows; } set { View.AllowUserToDeleteRows = value; } }
        /// <summary>
        /// The DataGridView has one multi-select switch, so Extended is stored like Simple and
        /// reads back as Simple in this stub; the True DBGrid keeps simple and extended selection
        /// as separate modes.
        /// </summary>
        public MultiSelectEnum MultiSelect { get { return View.MultiSelect ? MultiSelectEnum.Simple : MultiSelectEnum.None; } set { View.MultiSelect = value != MultiSelectEnum.None; } }
        public string Caption { get { return caption.Text; } set { caption.Text = value; caption.Visible = !string.IsNullOrEmpty(value); } }

        public object DataSource { get { return dataSource; } set { SetDataBinding(value, "", false); } }

        /// <summary>Binds the list; with holdFields the columns already set up keep their DataFields.</summary>
        public void SetDataBinding(object dataSource, string dataMember, bool holdFields)
        {
            this.dataSource = dataSource; this.dataMember = dataMember ?? "";
            var props = Manager.GetItemProperties();
            if (!holdFields || Columns.Count == 0)
            {
                Columns.Clear();
                foreach (PropertyDescriptor p in props) Columns.Add(new C1DataColumn(this, p.Name, p.Name));
            }
            // Columns named before binding stand for a layout that held the list's other columns too.
            if (Columns.Any(c => c.ByName))
                foreach (PropertyDescriptor p in props)
                    if (!Columns.Any(c => string.Equals(c.DataField, p.Name, StringComparison.OrdinalIgnoreCase))) Columns.Add(new C1DataColumn(this, p.Name, p.Name));
            View.DataSource = null;
            View.Columns.Clear();
            foreach (var c in Columns)
            {
                var p = Find(props, c.DataField);
                DataGridViewColumn col = p != null && (p.PropertyType == typeof(bool)) ? (DataGridViewColumn)new DataGridViewCheckBoxColumn() : new DataGridViewTextBoxColumn();
                col.DataPropertyName = c.DataField; col.Name = c.DataField; col.HeaderText = string.IsNullOrEmpty(c.Caption) ? c.DataField : c.Caption;
                col.SortMode = allowSort ? DataGridViewColumnSortMode.Automatic : DataGridViewColumnSortMode.NotSortable;
                View.Columns.Add(col);
                c.GridColumn = col;
            }
            View.DataMember = this.dataMember;
            View.DataSource = dataSource;
            Splits.Rebuild();
        }

        internal CurrencyManager Manager { get { return dataSource == null ? null : (CurrencyManager)BindingContext[dataSource, dataMember]; } }

        internal object ValueAt(C1DataColumn column, int row)
        {
            var cm = Manager;
            var item = cm.List[row];
            var p = Find(cm.GetItemProperties(), column.DataField);
            return p.GetValue(item);
        }

        static PropertyDescriptor Find(PropertyDescriptorCollection props, string name)
        {
            foreach (PropertyDescriptor p in props) if (string.Equals(p.Name, name, StringComparison.OrdinalIgnoreCase)) return p;
            return null;
        }

        C1DisplayColumn Display(int index)
        {
            if (index < 0 || index >= View.Columns.Count) return null;
            return Splits[0].DisplayColumns.FirstOrDefault(d => d.DataColumn.GridColumn == View.Columns[index]);
        }

        void OnCurrentCellChanged(object sender, EventArgs e)
        {
            int row = View.CurrentCell?.RowIndex ?? -1, col = View.CurrentCell?.ColumnIndex ?? -1;
            if (row == lastRow && col == lastCol) return;
            var args = new RowColChangeEventArgs(lastRow, lastCol);
            lastRow = row; lastCol = col;
            RowColChange?.Invoke(this, args);
        }

        void OnCellValidating(object sender, DataGridViewCellValidatingEventArgs e)
        {
            var c = Display(e.ColumnIndex);
            if (c == null || !View.IsCurrentCellDirty || e.RowIndex < 0) return;
            var args = new BeforeColUpdateEventArgs(c, View.Rows[e.RowIndex].Cells[e.ColumnIndex].Value);
            BeforeColUpdate?.Invoke(this, args);
            if (args.Cancel) { e.Cancel = true; View.CancelEdit(); }
        }

        internal int ContextRow = -1;

        void OnCellFormatting(object sender, DataGridViewCellFormattingEventArgs e)
        {
            var d = Display(e.ColumnIndex);
            if (d == null || e.RowIndex < 0) return;
            if (d.DataColumn.NumberFormat == "FormatText Event" && FormatText != null)
            {
                var args = new FormatTextEventArgs(d.DataColumn, e.RowIndex, e.Value == null || e.Value is DBNull ? "" : Convert.ToString(e.Value));
                FormatText(this, args);
                e.Value = args.Value; e.FormattingApplied = true;
            }
            // When FetchRowStyles is set, this stub raises FetchCellStyle for every cell of every
            // row; the True DBGrid raises its separate FetchRowStyle event for row styles instead.
            if ((d.FetchStyle || FetchRowStyles) && FetchCellStyle != null)
            {
                var style = new Style { BackColor = e.CellStyle.BackColor, ForeColor = e.CellStyle.ForeColor };
                ContextRow = e.RowIndex;
                try { FetchCellStyle(this, new FetchCellStyleEventArgs(e.RowIndex, d, style)); }
                finally { ContextRow = -1; }
                var b = style.BackColor; int a = Math.Max(0, Math.Min(255, style.Alpha));
                e.CellStyle.BackColor = Color.FromArgb((b.R * a + 255 * (255 - a)) / 255, (b.G * a + 255 * (255 - a)) / 255, (b.B * a + 255 * (255 - a)) / 255);
                e.CellStyle.ForeColor = style.ForeColor;
            }
        }

        /// <summary>Current row (index into the bound list).</summary>
        public int Bookmark
        {
            get { return View.CurrentCell?.RowIndex ?? (Manager?.Position ?? -1); }
            set
            {
                var col = View.Columns.Cast<DataGridViewColumn>().FirstOrDefault(c => c.Visible);
                if (col != null && value >= 0 && value < View.Rows.Count) View.CurrentCell = View.Rows[value].Cells[col.Index];
                else if (Manager != null) Manager.Position = value;
            }
        }
        public int Row { get { return Bookmark; } set { Bookmark = value; } }
        public int FirstRow
        {
            get { return View.FirstDisplayedScrollingRowIndex; }
            set { if (value >= 0 && value < View.Rows.Count) View.FirstDisplayedScrollingRowIndex = value; }
        }
        public int RowCount { get { return Manager?.Count ?? 0; } }
        public int RowBookmark(int row) { return row; }
        public int RowContaining(int y)
        {
            var hit = View.HitTest(View.RowHeadersVisible ? View.RowHeadersWidth + 1 : 1, y - View.Top);
            return hit.Type == DataGridViewHitTestType.Cell || hit.Type == DataGridViewHitTestType.RowHeader ? hit.RowIndex : -1;
        }
        public object this[int row, int col] { get { return Columns[col].CellValue(row); } }

        public bool EditActive
        {
            get { return View.IsCurrentCellInEditMode; }
            set { if (value) View.BeginEdit(false); else View.EndEdit(); }
        }

        /// <summary>Writes pending edits to the bound list.</summary>
        public void UpdateData() { View.EndEdit(); Manager?.EndCurrentEdit(); }

        /// <summary>Deletes the row at that list index from the bound list.</summary>
        public void Delete(int row) { Manager.RemoveAt(row); }

        /// <summary>
        /// BeginInit and EndInit do nothing in this stub; the True DBGrid uses them to hold back
        /// layout work while designer code sets its properties.
        /// </summary>
        public void BeginInit() { }
        public void EndInit() { }
    }

    public class C1DataColumn
    {
        readonly C1TrueDBGrid grid;
        internal DataGridViewColumn GridColumn;
        string dataField;
        internal C1DataColumn(C1TrueDBGrid grid, string caption, string field) { this.grid = grid; Caption = caption; dataField = field; }
        internal bool ByName;
        public string Caption { get; set; }
        public string DataField
        {
            get { return dataField; }
            set { dataField = value; if (GridColumn != null) GridColumn.DataPropertyName = value; }
        }
        public string NumberFormat { get; set; }
        public SortDirEnum SortDirection
        {
            get { return sort; }
            set
            {
                sort = value;
                if (GridColumn != null && value != SortDirEnum.None)
                    grid.View.Sort(GridColumn, value == SortDirEnum.Ascending ? ListSortDirection.Ascending : ListSortDirection.Descending);
            }
        }
        SortDirEnum sort;
        public object CellValue(int row) { return grid.ValueAt(this, row); }
        public string CellText(int row) { object v = CellValue(row); return v == null || v is DBNull ? "" : Convert.ToString(v); }
        /// <summary>The value in the current row (in FetchCellStyle, the row being styled).</summary>
        public object Value
        {
            get { return CellValue(grid.ContextRow >= 0 ? grid.ContextRow : grid.Bookmark); }
            set
            {
                var cell = grid.View.Rows[grid.Bookmark].Cells[GridColumn.Index];
                grid.View.CurrentCell = cell;
                cell.Value = value;
                grid.View.NotifyCurrentCellDirty(true);
            }
        }
    }

    public class C1DataColumnCollection : IEnumerable<C1DataColumn>
    {
        readonly C1TrueDBGrid grid;
        readonly List<C1DataColumn> list = new List<C1DataColumn>();
        internal C1DataColumnCollection(C1TrueDBGrid grid) { this.grid = grid; }
        internal void Clear() { list.Clear(); }
        internal void Add(C1DataColumn c) { list.Add(c); }
        public int Count { get { return list.Count; } }
        // The layout (PropBag) that predefines a form's columns is not in the repository: a column asked for by
        // position before binding is made then, with the ones before it.
        public C1DataColumn this[int index]
        {
            get
            {
                while (index >= list.Count && grid.DataSource == null) list.Add(new C1DataColumn(grid, "", ""));
                return list[index];
            }
        }
        public C1DataColumn this[string name]
        {
            get
            {
                var found = list.FirstOrDefault(c => string.Equals(c.Caption, name, StringComparison.OrdinalIgnoreCase))
                    ?? list.FirstOrDefault(c => string.Equals(c.DataField, name, StringComparison.OrdinalIgnoreCase));
                // ... and so is one asked for by name, on the data field of that name.
                if (found == null && grid.DataSource == null) { found = new C1DataColumn(grid, name, name) { ByName = true }; list.Add(found); }
                return found ?? throw new ArgumentException("No such column: " + name);
            }
        }
        public void RemoveAt(int index)
        {
            // Before binding, a column the missing layout (PropBag) would have predefined is not there to remove.
            if (index >= list.Count && grid.DataSource == null) return;
            var c = list[index];
            list.RemoveAt(index);
            if (c.GridColumn != null && grid.View.Columns.Contains(c.GridColumn)) grid.View.Columns.Remove(c.GridColumn);
            grid.Splits.Rebuild();
        }
        public IEnumerator<C1DataColumn> GetEnumerator() { return list.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return list.GetEnumerator(); }
    }

    public class C1DisplayColumn
    {
        internal C1DisplayColumn(C1DataColumn column) { DataColumn = column; }
        public C1DataColumn DataColumn { get; }
        public string Name { get { return DataColumn.Caption; } }
        public bool Visible { get { return DataColumn.GridColumn?.Visible ?? false; } set { if (DataColumn.GridColumn != null) DataColumn.GridColumn.Visible = value; } }
        public int Width { get { return DataColumn.GridColumn?.Width ?? 0; } set { if (DataColumn.GridColumn != null) DataColumn.GridColumn.Width = value; } }
        public bool Locked { get { return DataColumn.GridColumn?.ReadOnly ?? false; } set { if (DataColumn.GridColumn != null) DataColumn.GridColumn.ReadOnly = value; } }
        /// <summary>The grid raises FetchCellStyle for this column's cells.</summary>
        public bool FetchStyle { get; set; }
    }

    public class C1DisplayColumnCollection : IEnumerable<C1DisplayColumn>
    {
        internal readonly List<C1DisplayColumn> List = new List<C1DisplayColumn>();
        internal C1TrueDBGrid Grid;
        public int Count { get { return List.Count; } }
        public C1DisplayColumn this[int index] { get { return List[index]; } }
        public C1DisplayColumn this[string name]
        {
            get
            {
                Func<C1DisplayColumn> find = () => List.FirstOrDefault(c => string.Equals(c.Name, name, StringComparison.OrdinalIgnoreCase));
                // Before binding, a column of the missing layout is made as the data columns are.
                if (find() == null && Grid != null && Grid.DataSource == null) { var c = Grid.Columns[name]; Grid.Splits.Rebuild(); }
                return find() ?? throw new ArgumentException("No such column: " + name);
            }
        }
        public IEnumerator<C1DisplayColumn> GetEnumerator() { return List.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return List.GetEnumerator(); }
    }

    /// <summary>A named view of the grid. The DataGridView shows one, so every split shows the same columns.</summary>
    public class Split
    {
        readonly C1TrueDBGrid grid;
        internal Split(C1TrueDBGrid grid, string name) { this.grid = grid; Name = name; }
        public string Name { get; }
        public string Caption { get; set; }
        public C1DisplayColumnCollection DisplayColumns { get; internal set; } = new C1DisplayColumnCollection();
        public RowCollection Rows { get { return new RowCollection(grid); } }
    }

    public class RowCollection
    {
        readonly C1TrueDBGrid grid;
        internal RowCollection(C1TrueDBGrid grid) { this.grid = grid; }
        public int Count { get { return grid.RowCount; } }
    }

    public class SplitCollection : IEnumerable<Split>
    {
        readonly C1TrueDBGrid grid;
        readonly List<Split> list = new List<Split>();
        C1DisplayColumnCollection shared;
        internal SplitCollection(C1TrueDBGrid grid) { this.grid = grid; shared = new C1DisplayColumnCollection { Grid = grid }; list.Add(new Split(grid, "Split0") { DisplayColumns = shared }); }

        internal void Rebuild()
        {
            var old = shared.List.ToDictionary(d => d.DataColumn);
            shared.List.Clear();
            foreach (var c in grid.Columns)
            {
                C1DisplayColumn d;
                var keep = old.TryGetValue(c, out d) ? d : new C1DisplayColumn(c);
                shared.List.Add(keep);
            }
        }

        public int Count { get { return list.Count; } }
        public Split this[int index] { get { return list[index]; } }
        public Split this[string name]
        {
            get
            {
                var s = list.FirstOrDefault(x => string.Equals(x.Name, name, StringComparison.OrdinalIgnoreCase));
                if (s == null) { s = new Split(grid, name) { DisplayColumns = shared }; list.Add(s); }
                return s;
            }
        }
        public IEnumerator<Split> GetEnumerator() { return list.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return list.GetEnumerator(); }
    }

    /// <summary>The selected rows as list indexes, lowest first.</summary>
    public class SelectedRowCollection : IEnumerable<int>
    {
        readonly C1TrueDBGrid grid;
        internal SelectedRowCollection(C1TrueDBGrid grid) { this.grid = grid; }
        List<int> Rows { get { return grid.View.SelectedRows.Cast<DataGridViewRow>().Select(r => r.Index).OrderBy(i => i).ToList(); } }
        public int Count { get { return grid.View.SelectedRows.Count; } }
        public int this[int index] { get { return Rows[index]; } }
        public void Add(int row) { if (row >= 0 && row < grid.View.Rows.Count) grid.View.Rows[row].Selected = true; }
        public void Clear() { grid.View.ClearSelection(); }
        public IEnumerator<int> GetEnumerator() { return Rows.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return Rows.GetEnumerator(); }
    }
}
