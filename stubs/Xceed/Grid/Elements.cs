// Stand-in for the commercial Xceed grid control library, built on Windows Forms:
// the grid elements (columns, rows, cells, groups) that the GridControl shows.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using Xceed.Grid.Collections;

namespace Xceed.Grid
{
    public enum StatFunction { None, Count, Sum, Average, Minimum, Maximum }
    public enum HorizontalAlignment { Default, Left, Center, Right }
    public enum VerticalAlignment { Default, Top, Center, Bottom }

    public delegate void AddingDataRowEventHandler(object sender, AddingDataRowEventArgs e);

    public class AddingDataRowEventArgs : EventArgs
    {
        public AddingDataRowEventArgs(DataRow dataRow) { DataRow = dataRow; }
        public DataRow DataRow { get; private set; }
    }

    /// <summary>
    /// Common look of columns, rows and cells. An empty colour, a null font or an unset read-only
    /// flag means "as the element above": cell, then row, then column, then grid.
    /// </summary>
    public abstract class GridElement
    {
        internal Color _backColor = Color.Empty, _foreColor = Color.Empty;
        internal Font _font;
        internal bool? _readOnly;
        private bool _visible = true;

        internal virtual GridControl Grid { get { return null; } }

        public virtual bool ReadOnly { get { return _readOnly ?? false; } set { _readOnly = value; Changed(); } }
        public virtual bool Visible { get { return _visible; } set { _visible = value; Changed(true); } }
        public Color BackColor { get { return _backColor; } set { _backColor = value; Changed(); } }
        public Color ForeColor { get { return _foreColor; } set { _foreColor = value; Changed(); } }
        public virtual Font Font
        {
            get { return _font ?? (Grid != null ? Grid.Font : System.Windows.Forms.Control.DefaultFont); }
            set { _font = value; Changed(); }
        }

        /// <summary>Tells the grid to show the change (layout true: rows or columns come or go).</summary>
        internal void Changed(bool layout = false)
        {
            if (Grid != null) Grid.OnElementChanged(this, layout);
        }
    }

    #region Columns
    public class Column : GridElement
    {
        internal GridControl _grid;
        internal int _pendingVisibleIndex = -1;
        internal bool _sortAscending = true;
        private string _title, _formatSpecifier;
        private int _width = 100, _minWidth = 5, _maxWidth = 10000;
        private bool _fixed;
        private HorizontalAlignment _alignment;
        private Editors.CellEditorManager _editor;
        private Viewers.CellViewerManager _viewer;

        public Column() { }
        public Column(string fieldName) { FieldName = fieldName; }
        public Column(string fieldName, Type dataType) { FieldName = fieldName; DataType = dataType; }

        internal override GridControl Grid { get { return _grid; } }

        public string FieldName { get; protected set; }
        public Type DataType { get; set; } = typeof(object);
        public object Tag { get; set; }
        public string Title { get { return _title ?? FieldName; } set { _title = value; Changed(true); } }
        public string FormatSpecifier { get { return _formatSpecifier; } set { _formatSpecifier = value; Changed(); } }
        public int Width { get { return _width; } set { _width = Math.Max(_minWidth, value); Changed(true); } }
        public int MinWidth { get { return _minWidth; } set { _minWidth = value; Changed(true); } }
        public int MaxWidth { get { return _maxWidth; } set { _maxWidth = value; Changed(true); } }
        public bool Fixed { get { return _fixed; } set { _fixed = value; Changed(true); } }
        public HorizontalAlignment HorizontalAlignment { get { return _alignment; } set { _alignment = value; Changed(); } }
        public Editors.CellEditorManager CellEditorManager { get { return _editor; } set { _editor = value; Changed(); } }
        public Viewers.CellViewerManager CellViewerManager { get { return _viewer; } set { _viewer = value; Changed(); } }

        /// <summary>Position among the grid's columns; setting it moves the column and shifts the others.</summary>
        public int VisibleIndex
        {
            get { return _grid != null ? _grid.Columns.OrderOf(this) : _pendingVisibleIndex; }
            set
            {
                if (_grid == null) _pendingVisibleIndex = value;
                else { _grid.Columns.Move(this, value); Changed(true); }
            }
        }
    }

    public class DataBoundColumn : Column
    {
        public DataBoundColumn() { }
        public DataBoundColumn(string fieldName) : base(fieldName) { }

        /// <summary>True while the grid's data source has a field of this name.</summary>
        public bool Linked { get; internal set; }

        public void Initialize(string fieldName) { FieldName = fieldName; }
    }
    #endregion

    #region Cells
    public abstract class Cell : GridElement
    {
        protected Cell() { }
        protected Cell(string fieldName) { FieldName = fieldName; }

        public string FieldName { get; protected set; }
        public Row ParentRow { get; internal set; }
        public Column ParentColumn { get { return Grid != null ? Grid.Columns[FieldName] : null; } }
        internal override GridControl Grid { get { return ParentRow != null ? ParentRow.Grid : null; } }

        public override Font Font
        {
            get { return _font ?? (ParentRow != null ? ParentRow.Font : base.Font); }
            set { base.Font = value; }
        }

        /// <summary>Cell flag if set, else the row's, else the column's; a read-only grid wins.</summary>
        public override bool ReadOnly
        {
            get
            {
                if (Grid != null && Grid.ReadOnly) return true;
                if (_readOnly.HasValue) return _readOnly.Value;
                DataRow template = ParentRow is DataRow && Grid != null ? Grid.DataRowTemplate : null;
                Cell templateCell = template != null && template != ParentRow ? template.Cells[FieldName] : null;
                if (templateCell != null && templateCell._readOnly.HasValue) return templateCell._readOnly.Value;
                if (ParentRow != null && ParentRow._readOnly.HasValue) return ParentRow._readOnly.Value;
                return ParentColumn != null && ParentColumn.ReadOnly;
            }
            set { base.ReadOnly = value; }
        }

        public virtual object Value { get; set; }

        /// <summary>Raised on the cell of the grid's data row template when the user double-clicks
        /// a data cell of that field; the sender is the cell clicked.</summary>
        public event EventHandler DoubleClick;
        internal void RaiseDoubleClick(Cell clicked) { if (DoubleClick != null) DoubleClick(clicked, EventArgs.Empty); }

        /// <summary>Raised on the cell of the grid's data row template when the user clicks a
        /// data cell of that field; the sender is the cell clicked.</summary>
        public event EventHandler Click;
        internal void RaiseClick(Cell clicked) { if (Click != null) Click(clicked, EventArgs.Empty); }

    }

    /// <summary>A cell of a data row: reads and writes the field of the row's source object.</summary>
    public class DataCell : Cell
    {
        public DataCell() { }
        public DataCell(string fieldName) : base(fieldName) { }
        public void Initialize(string fieldName) { FieldName = fieldName; }

        public override object Value
        {
            get
            {
                DataRow row = ParentRow as DataRow;
                PropertyDescriptor pd = Grid != null ? Grid.GetField(FieldName) : null;
                if (row == null || row.SourceObject == null || pd == null) return base.Value;
                object value = pd.GetValue(row.SourceObject);
                return value is DBNull ? null : value;
            }
            set
            {
                DataRow row = ParentRow as DataRow;
                PropertyDescriptor pd = Grid != null ? Grid.GetField(FieldName) : null;
                if (row == null || row.SourceObject == null || pd == null) { base.Value = value; return; }
                object converted = GridControl.ConvertValue(value, pd.PropertyType);
                if (converted == null && row.SourceObject is System.Data.DataRowView) converted = DBNull.Value;
                pd.SetValue(row.SourceObject, converted);
                row._modified = true;
                Changed();
            }
        }
    }

    public class ColumnManagerCell : Cell
    {
        public ColumnManagerCell() { }
        public ColumnManagerCell(string fieldName) : base(fieldName) { }
        public void Initialize(string fieldName) { FieldName = fieldName; }
        public override object Value { get { return ParentColumn != null ? ParentColumn.Title : FieldName; } set { } }
    }

    /// <summary>A cell of the insertion row: holds what the user types until the new row is added.</summary>
    public class InsertionCell : Cell
    {
        public InsertionCell() { }
        public InsertionCell(string fieldName) : base(fieldName) { }
        internal bool _hasValue;
        internal void SetValueSilently(object value) { base.Value = value; }
        public override object Value { get { return base.Value; } set { base.Value = value; _hasValue = true; if (ParentRow != null) ParentRow._modified = true; Changed(); } }
    }

    public class ValueCell : Cell
    {
        public ValueCell() { }
        public ValueCell(string fieldName) : base(fieldName) { }
        public override object Value { get { return base.Value; } set { base.Value = value; Changed(); } }
    }

    /// <summary>A cell of a summary row: its value is computed over the rows of its group (or of
    /// the whole grid) from the field StatFieldName with StatFunction.</summary>
    public class SummaryCell : ValueCell
    {
        private StatFunction _statFunction;
        private string _statFieldName;

        public SummaryCell() { }
        public SummaryCell(string fieldName) : base(fieldName) { }

        public StatFunction StatFunction { get { return _statFunction; } set { _statFunction = value; Changed(); } }
        public string StatFieldName { get { return _statFieldName ?? FieldName; } set { _statFieldName = value; Changed(); } }
        public string FormatSpecifier { get; set; }

        public override object Value
        {
            get
            {
                if (_statFunction == StatFunction.None) return base.Value;
                SummaryRow row = ParentRow as SummaryRow;
                ReadOnlyDataRowList rows = row == null ? null
                    : row.ParentGroup != null ? row.ParentGroup.GetSortedDataRows(true)
                    : Grid != null ? Grid.DataRows : null;
                if (rows == null) return null;
                var values = rows.Select(r => r.Cells[StatFieldName] == null ? null : r.Cells[StatFieldName].Value)
                                 .Where(v => v != null && !(v is DBNull)).ToList();
                if (_statFunction == StatFunction.Count) return values.Count;
                var numbers = values.Select(v => Convert.ToDecimal(v)).ToList();
                switch (_statFunction)
                {
                    case StatFunction.Sum: return numbers.Sum();
                    case StatFunction.Average: return numbers.Count == 0 ? (object)null : numbers.Average();
                    case StatFunction.Minimum: return numbers.Count == 0 ? (object)null : numbers.Min();
                    default: return numbers.Count == 0 ? (object)null : numbers.Max();
                }
            }
            set { base.Value = value; }
        }

        internal SummaryCell CloneEmpty()
        {
            return new SummaryCell(FieldName) { _statFunction = _statFunction, _statFieldName = _statFieldName, FormatSpecifier = FormatSpecifier };
        }
    }
    #endregion

    #region Rows
    public abstract class Row : GridElement
    {
        internal GridControl _grid;
        internal bool _modified, _heightSet;
        private int _height = 20;

        protected Row() { Cells = new CellList(this); }

        internal override GridControl Grid { get { return _grid; } }
        public GridControl GridControl { get { return _grid; } }
        public CellList Cells { get; private set; }
        public int Height { get { return _height; } set { _height = value; _heightSet = true; Changed(true); } }

        public override Font Font
        {
            get
            {
                DataRow template = this is DataRow && _grid != null && _grid.DataRowTemplate != this ? _grid.DataRowTemplate : null;
                return _font ?? (template != null ? template.Font : base.Font);
            }
            set { base.Font = value; }
        }

        /// <summary>The kind of cell this row holds, made for each column the row has no cell for.</summary>
        internal virtual Cell CreateCell(string fieldName) { return new ValueCell(fieldName); }

        /// <summary>Commits what the user changed in the row (raises EndingEdit on data rows).</summary>
        public virtual void EndEdit() { if (_grid != null) _grid.CommitRow(this); }

        /// <summary>Drops what the user typed in the row.</summary>
        public virtual void CancelEdit()
        {
            if (_grid != null) _grid.CancelRowEdit(this);
            _modified = false;
        }
    }

    public class DataRow : Row, ISupportInitialize
    {
        internal DataRow _template;

        public DataRow() { }

        public object SourceObject { get; internal set; }

        public event CancelEventHandler EndingEdit;

        internal override Cell CreateCell(string fieldName) { return new DataCell(fieldName); }

        /// <summary>Raises EndingEdit on this row and on the template it was made from, with this row as sender.</summary>
        internal void RaiseEndingEdit(CancelEventArgs e)
        {
            if (EndingEdit != null) EndingEdit(this, e);
            if (_template != null && _template != this && _template.EndingEdit != null) _template.EndingEdit(this, e);
        }

        /// <summary>Removes the row's source object from the grid's data source.</summary>
        public void Remove() { if (_grid != null) _grid.RemoveDataRow(this); }

        public override void CancelEdit()
        {
            IEditableObject editable = SourceObject as IEditableObject;
            if (editable != null && _modified) editable.CancelEdit();
            base.CancelEdit();
        }

        void ISupportInitialize.BeginInit() { }
        void ISupportInitialize.EndInit() { }
    }

    public class ValueRow : Row
    {
        public ValueRow() { }
    }

    public class SummaryRow : ValueRow
    {
        public SummaryRow() { }
        public Group ParentGroup { get; internal set; }
        internal override Cell CreateCell(string fieldName) { return new SummaryCell(fieldName); }
    }

    public class InsertionRow : Row
    {
        public InsertionRow() { }
        internal override Cell CreateCell(string fieldName) { return new InsertionCell(fieldName); }
    }

    /// <summary>The band where the user drags columns to group by; grouping shows flat here, so the band is not drawn.</summary>
    public class GroupByRow : Row
    {
        public GroupByRow() { }
    }

    /// <summary>The column header row of the grid.</summary>
    public class ColumnManagerRow : Row, ISupportInitialize
    {
        public ColumnManagerRow() { ReportStyle = new Reporting.ReportStyle(); }
        public Reporting.ReportStyle ReportStyle { get; private set; }
        internal override Cell CreateCell(string fieldName) { return new ColumnManagerCell(fieldName); }
        void ISupportInitialize.BeginInit() { }
        void ISupportInitialize.EndInit() { }
    }

    /// <summary>The title row the grid shows above the rows of a group.</summary>
    public class GroupManagerRow : Row
    {
        internal GroupManagerRow(Group group) { Group = group; }
        public Group Group { get; private set; }
    }
    #endregion

    #region Groups
    /// <summary>As a template (in GridControl.GroupTemplates) it names the field to group by and
    /// its footer rows; the grid makes one Group per distinct value.</summary>
    public class Group
    {
        internal readonly System.Collections.Generic.List<DataRow> _rows = new System.Collections.Generic.List<DataRow>();
        internal Group _parent;

        public Group() { FooterRows = new RowList(null); Groups = new GroupList(); }
        public Group(string groupBy) : this() { GroupBy = groupBy; }

        public string GroupBy { get; set; }
        public object Key { get; internal set; }
        public string Title { get; set; }
        public GroupList Groups { get; private set; }
        public RowList FooterRows { get; private set; }
        public GroupManagerRow HeaderRow { get; internal set; }
        public Group ParentGroup { get { return _parent; } }

        /// <summary>The group's data rows in display order (with those of its sub-groups if recursive).</summary>
        public ReadOnlyDataRowList GetSortedDataRows(bool recursive)
        {
            var rows = new System.Collections.Generic.List<DataRow>(_rows);
            if (recursive) foreach (Group g in Groups) rows.AddRange(g.GetSortedDataRows(true));
            return new ReadOnlyDataRowList(rows);
        }
    }
    #endregion
}
