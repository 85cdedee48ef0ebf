// Stand-in for the commercial Xceed grid control library, built on Windows Forms:
// GridControl shows its bound rows in a DataGridView and keeps the grid's own row, cell and
// column objects (with their values, looks and events) in step with it.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Xceed.Grid.Collections;

namespace Xceed.Grid
{
    /// <summary>Holds the grid licence key the program hands over; the stand-in needs none.</summary>
    public static class Licenser
    {
        public static string LicenseKey { get; set; }
    }

    public class RowSelectorPane
    {
        private readonly DataGridView _view;
        internal RowSelectorPane(DataGridView view) { _view = view; }
        public int Width { get { return _view.RowHeadersVisible ? _view.RowHeadersWidth : 0; } set { _view.RowHeadersWidth = Math.Max(4, value); } }
        public bool Visible { get { return _view.RowHeadersVisible; } set { _view.RowHeadersVisible = value; } }
    }

    public class GridControl : Control, ISupportInitialize
    {
        #region Fields
        private readonly DataGridView _view;
        private readonly List<DataRow> _dataRows = new List<DataRow>();
        private readonly List<Row> _shown = new List<Row>();
        private readonly HashSet<Control> _hookedEditors = new HashSet<Control>();
        private object _dataSource;
        private string _dataMember = string.Empty;
        private IList _list;
        private IBindingList _boundList;
        private PropertyDescriptorCollection _fields;
        private DataRow _dataRowTemplate;
        private InsertionRow _insertionRow;
        private Row _lastCurrentRow;
        /// <summary>The row made current before the view had a window handle (the view cannot move its current cell then).</summary>
        private Row _pendingCurrentRow;
        private int _initCount;
        private bool _filling, _committing, _inViewEvent, _viewRefreshPosted, _inListChanged, _currentRowPosted;
        private Control _editorControl;
        private Cell _editorCell;
        private PropertyDescriptor _editorProperty;
        private bool _readOnly;
        #endregion

        #region Constructor
        public GridControl()
        {
            _view = new DataGridView
            {
                Dock = DockStyle.Fill,
                AllowUserToAddRows = false,
                AllowUserToDeleteRows = false,
                AllowUserToResizeRows = false,
                AutoGenerateColumns = false,
                SelectionMode = DataGridViewSelectionMode.FullRowSelect,
                MultiSelect = false,
                RowHeadersWidth = 20,
                BackgroundColor = SystemColors.Window,
                EditMode = DataGridViewEditMode.EditOnKeystrokeOrF2,
            };
            Columns = new ColumnList(this);
            FixedHeaderRows = new RowList(this);
            FixedFooterRows = new RowList(this);
            SortedColumns = new SortedColumnList(this);
            GroupTemplates = new GroupList(() => RebuildRows());
            Groups = new GroupList();
            SelectedRows = new SelectedRowList(this);
            RowSelectorPane = new RowSelectorPane(_view);
            ReportStyle = new Reporting.ReportStyle();
            DataRows = new ReadOnlyDataRowList(_dataRows);
            AutoCreateColumns = true;
            DataRowTemplate = new DataRow();
            Controls.Add(_view);
            WireView();
        }
        #endregion

        #region Public Properties
        /// <summary>A grid made in code has room for its rows before it is laid out (the view cannot move its current row at size 0).</summary>
        protected override Size DefaultSize { get { return new Size(300, 150); } }

        public ColumnList Columns { get; private set; }
        public ReadOnlyDataRowList DataRows { get; private set; }
        public RowList FixedHeaderRows { get; private set; }
        public RowList FixedFooterRows { get; private set; }
        public SortedColumnList SortedColumns { get; private set; }
        /// <summary>One Group per grouping level (its GroupBy names the field); changing the list regroups.</summary>
        public GroupList GroupTemplates { get; private set; }
        /// <summary>The groups of the data rows (empty when GroupTemplates is).</summary>
        public GroupList Groups { get; private set; }
        public SelectedRowList SelectedRows { get; private set; }
        public RowSelectorPane RowSelectorPane { get; private set; }
        public Reporting.ReportStyle ReportStyle { get; private set; }
        public bool AutoCreateColumns { get; set; }
        public bool ClipCurrentCellSelection { get; set; }
        public bool ShowFocusRectangle { get; set; }

        public object DataSource { get { return _dataSource; } set { SetDataBinding(value, _dataMember); } }
        public string DataMember { get { return _dataMember; } set { SetDataBinding(_dataSource, value); } }

        public bool ReadOnly
        {
            get { return _readOnly; }
            set { _readOnly = value; _view.ReadOnly = value; if (value) HideEditor(); }
        }

        public BorderStyle BorderStyle { get { return _view.BorderStyle; } set { _view.BorderStyle = value; } }

        public SelectionMode SelectionMode
        {
            get { return _view.MultiSelect ? SelectionMode.MultiExtended : SelectionMode.One; }
            set { _view.MultiSelect = value == SelectionMode.MultiExtended || value == SelectionMode.MultiSimple; }
        }

        /// <summary>The row every data row is made from: its cells' looks and its EndingEdit handlers apply to all.</summary>
        public DataRow DataRowTemplate
        {
            get { return _dataRowTemplate; }
            set
            {
                if (_dataRowTemplate != null) _dataRowTemplate._grid = null;
                _dataRowTemplate = value ?? new DataRow();
                AttachRow(_dataRowTemplate, true, false);
                foreach (DataRow row in _dataRows) row._template = _dataRowTemplate;
                RefreshView();
            }
        }

        /// <summary>The row where the user types a new row; setting it puts it among the fixed header rows.</summary>
        public InsertionRow InsertionRow
        {
            get { return _insertionRow; }
            set
            {
                if (_insertionRow == value) return;
                if (_insertionRow != null && FixedHeaderRows.Contains(_insertionRow)) FixedHeaderRows.Remove(_insertionRow);
                _insertionRow = value;
                if (value != null && !FixedHeaderRows.Contains(value)) FixedHeaderRows.Add(value);
            }
        }

        public Row CurrentRow
        {
            get
            {
                if (_pendingCurrentRow != null) return _pendingCurrentRow;
                return _view.CurrentCell == null ? null : RowAt(_view.CurrentCell.RowIndex);
            }
            set { SetCurrentCell(value, -1); }
        }

        /// <summary>Makes the row current at the column given (else at its first visible column);
        /// before the view has a handle the row is kept and made current once the handle exists.</summary>
        private void SetCurrentCell(Row value, int columnIndex)
        {
            int index = value == null ? -1 : _shown.IndexOf(value);
            _pendingCurrentRow = null;
            if (!_view.IsHandleCreated)
            {
                _pendingCurrentRow = index < 0 ? null : value;
                OnViewCurrentCellChanged();
                return;
            }
            DataGridViewColumn first = _view.Columns.Cast<DataGridViewColumn>().Where(c => c.Visible).OrderBy(c => c.DisplayIndex).FirstOrDefault();
            if (index < 0 || first == null || index >= _view.Rows.Count) { _view.CurrentCell = null; return; }
            if (columnIndex < 0 || columnIndex >= _view.Columns.Count || !_view.Columns[columnIndex].Visible) columnIndex = first.Index;
            _view.CurrentCell = _view.Rows[index].Cells[columnIndex];
            // Mono's view at times keeps its current row (seen after a refresh kept the first row
            // current); it moves once its current cell is cleared.
            if (_view.CurrentCell == null || _view.CurrentCell.RowIndex != index) { _view.CurrentCell = null; _view.CurrentCell = _view.Rows[index].Cells[columnIndex]; }
            OnViewCurrentCellChanged();
        }

        public Column CurrentColumn
        {
            get { return _view.CurrentCell == null ? null : (Column)_view.Columns[_view.CurrentCell.ColumnIndex].Tag; }
        }
        #endregion

        #region Events
        public event EventHandler CurrentRowChanged;
        /// <summary>Raised when a row typed in the insertion row is added; e.DataRow.SourceObject is the new item.</summary>
        public event AddingDataRowEventHandler AddingDataRow;
        #endregion

        #region Public Methods
        public void SetDataBinding(object dataSource, string dataMember)
        {
            if (_boundList != null) _boundList.ListChanged -= BoundList_ListChanged;
            _dataSource = dataSource;
            _dataMember = dataMember ?? string.Empty;
            _list = null; _boundList = null; _fields = null;
            if (_initCount == 0) Rebind();
        }

        public void BeginInit() { _initCount++; }

        public void EndInit()
        {
            if (_initCount > 0 && --_initCount == 0) Rebind();
        }

        /// <summary>Ends the cell edit in progress and commits the current row.</summary>
        public void EndEdit()
        {
            HideEditor();
            _view.EndEdit();
            Row row = CurrentRow;
            if (row != null) CommitRow(row);
        }

        /// <summary>Puts the grid's rows back in the order of SortedColumns (and the groups of GroupTemplates).</summary>
        public void UpdateGrouping() { RebuildRows(); }
        #endregion

        #region Binding
        /// <summary>Reads the list and its fields, links or makes a column per field and makes the rows.</summary>
        private void Rebind()
        {
            if (_dataSource != null)
            {
                _list = (string.IsNullOrEmpty(_dataMember) ? ListBindingHelper.GetList(_dataSource)
                    : ListBindingHelper.GetList(_dataSource, _dataMember)) as IList;
                _fields = GetItemProperties(_list);
                if (_boundList != null) _boundList.ListChanged -= BoundList_ListChanged;
                _boundList = _list as IBindingList;
                if (_boundList != null) _boundList.ListChanged += BoundList_ListChanged;
            }
            foreach (Column column in Columns)
            {
                PropertyDescriptor pd = GetField(column.FieldName);
                if (pd != null) column.DataType = Nullable.GetUnderlyingType(pd.PropertyType) ?? pd.PropertyType;
                DataBoundColumn bound = column as DataBoundColumn;
                if (bound != null) bound.Linked = pd != null;
            }
            if (_fields != null && AutoCreateColumns)
            {
                // Fields met once the grid has its columns (a data source replaced) come hidden:
                // the grid shows the columns the code set up.
                bool hidden = Columns.Count > 0;
                foreach (PropertyDescriptor pd in _fields)
                {
                    if (Columns[pd.Name] != null) continue;
                    DataBoundColumn column = new DataBoundColumn(pd.Name);
                    column.DataType = Nullable.GetUnderlyingType(pd.PropertyType) ?? pd.PropertyType;
                    column.Linked = true;
                    if (hidden) column.Visible = false;
                    Columns.Add(column);
                }
            }
            RebuildRows();
        }

        /// <summary>The fields of the list's items (from the list itself when it describes them).</summary>
        internal static PropertyDescriptorCollection GetItemProperties(IList list)
        {
            if (list == null) return null;
            ITypedList typed = list as ITypedList;
            if (typed != null) return typed.GetItemProperties(null);
            Type itemType = ListBindingHelper.GetListItemType(list);
            if (itemType == typeof(object) && list.Count > 0 && list[0] != null) return TypeDescriptor.GetProperties(list[0]);
            return TypeDescriptor.GetProperties(itemType);
        }

        internal PropertyDescriptor GetField(string fieldName)
        {
            return _fields == null || fieldName == null ? null : _fields.Find(fieldName, false);
        }

        private void BoundList_ListChanged(object sender, ListChangedEventArgs e)
        {
            if (_committing || _initCount > 0) return;
            if (e.ListChangedType == ListChangedType.ItemChanged) { RefreshValues(); return; }
            // The list's own CurrencyManager hears of the change after the grid: it is left to
            // move its position itself.
            _inListChanged = true;
            try
            {
                if (e.ListChangedType == ListChangedType.PropertyDescriptorAdded
                    || e.ListChangedType == ListChangedType.PropertyDescriptorDeleted
                    || e.ListChangedType == ListChangedType.PropertyDescriptorChanged) Rebind();
                else RebuildRows();
            }
            finally { _inListChanged = false; }
        }

        /// <summary>Makes a data row per list item (keeping the row objects of items already shown),
        /// sorts them, groups them and shows them.</summary>
        private void RebuildRows()
        {
            var old = new Dictionary<object, DataRow>();
            foreach (DataRow row in _dataRows)
                if (row.SourceObject != null && !old.ContainsKey(row.SourceObject)) old[row.SourceObject] = row;
            _dataRows.Clear();
            if (_list != null)
            {
                foreach (object item in _list)
                {
                    DataRow row;
                    if (item == null || !old.TryGetValue(item, out row))
                    {
                        row = new DataRow { SourceObject = item };
                    }
                    row._template = _dataRowTemplate;
                    AttachRow(row, true, false);
                    _dataRows.Add(row);
                }
            }
            SortAndGroup();
            RefreshView();
        }

        private void SortAndGroup()
        {
            var keys = GroupTemplates.Where(g => Columns[g.GroupBy] != null).Select(g => Tuple.Create(g.GroupBy, true))
                .Concat(SortedColumns.Select(c => Tuple.Create(c.FieldName, c._sortAscending))).ToList();
            IEnumerable<DataRow> sorted = _dataRows;
            IOrderedEnumerable<DataRow> ordered = null;
            foreach (var key in keys)
            {
                var k = key;
                Func<DataRow, object> selector = r => r.Cells[k.Item1] == null ? null : r.Cells[k.Item1].Value;
                var comparer = Comparer<object>.Create(CompareValues);
                if (ordered == null) ordered = k.Item2 ? sorted.OrderBy(selector, comparer) : sorted.OrderByDescending(selector, comparer);
                else ordered = k.Item2 ? ordered.ThenBy(selector, comparer) : ordered.ThenByDescending(selector, comparer);
            }
            if (ordered != null)
            {
                var list = ordered.ToList();
                _dataRows.Clear();
                _dataRows.AddRange(list);
            }
            Groups.Clear();
            var levels = GroupTemplates.Where(g => Columns[g.GroupBy] != null).ToList();
            if (levels.Count > 0) BuildGroups(Groups, _dataRows, levels, 0, null);
        }

        private void BuildGroups(GroupList target, List<DataRow> rows, List<Group> levels, int level, Group parent)
        {
            Group template = levels[level];
            Column column = Columns[template.GroupBy];
            foreach (var part in rows.GroupBy(r => r.Cells[template.GroupBy].Value ?? DBNull.Value))
            {
                Group group = new Group(template.GroupBy) { Key = part.Key is DBNull ? null : part.Key, _parent = parent };
                group.Title = FormatValue(group.Key, column.FormatSpecifier);
                group.HeaderRow = new GroupManagerRow(group) { _grid = this };
                if (level + 1 < levels.Count) BuildGroups(group.Groups, part.ToList(), levels, level + 1, group);
                else group._rows.AddRange(part);
                foreach (SummaryRow footer in template.FooterRows.OfType<SummaryRow>())
                {
                    SummaryRow copy = new SummaryRow { ParentGroup = group, _grid = this };
                    copy._backColor = footer._backColor; copy._foreColor = footer._foreColor; copy._font = footer._font;
                    foreach (Cell cell in footer.Cells) copy.Cells.Add(((SummaryCell)cell).CloneEmpty());
                    EnsureCells(copy);
                    group.FooterRows.Add(copy);
                }
                target.Add(group);
            }
        }

        internal static int CompareValues(object a, object b)
        {
            if (a is DBNull) a = null;
            if (b is DBNull) b = null;
            if (a == null || b == null) return a == null ? (b == null ? 0 : -1) : 1;
            if (a.GetType() == b.GetType() && a is IComparable) return ((IComparable)a).CompareTo(b);
            if (IsNumber(a) && IsNumber(b)) return Convert.ToDecimal(a).CompareTo(Convert.ToDecimal(b));
            return string.Compare(a.ToString(), b.ToString(), StringComparison.CurrentCulture);
        }

        private static bool IsNumber(object v) { return v != null && IsNumericType(v.GetType()); }

        internal static bool IsNumericType(Type t)
        {
            return t == typeof(int) || t == typeof(long) || t == typeof(short) || t == typeof(byte)
                || t == typeof(decimal) || t == typeof(double) || t == typeof(float);
        }
        #endregion

        #region Rows and edits (called by the elements)
        internal void AttachRow(Row row, bool attach, bool refresh = true)
        {
            row._grid = attach ? this : null;
            if (attach) EnsureCells(row);
            InsertionRow insertion = row as InsertionRow;
            if (insertion != null)
            {
                if (attach) _insertionRow = insertion;
                else if (_insertionRow == insertion) _insertionRow = null;
            }
            if (refresh) RefreshView();
        }

        private void EnsureCells(Row row)
        {
            foreach (Column column in Columns)
                if (row.Cells[column.FieldName] == null) row.Cells.Add(row.CreateCell(column.FieldName));
        }

        private IEnumerable<Row> AttachedRows()
        {
            return new Row[] { _dataRowTemplate }.Concat(FixedHeaderRows).Concat(FixedFooterRows).Concat(_dataRows);
        }

        internal void OnColumnsChanged()
        {
            foreach (Row row in AttachedRows()) EnsureCells(row);
            if (_initCount == 0) RefreshView();
        }

        internal void OnSortChanged() { if (_initCount == 0) RebuildRows(); }

        internal void OnElementChanged(GridElement element, bool layout)
        {
            if (_filling || _initCount > 0) return;
            if (element is Column) { if (SyncColumns()) RefreshView(); _view.Invalidate(); return; }
            if (layout) { RefreshView(); return; }
            Cell cell = element as Cell;
            if (cell != null) RefreshValues();
            else _view.Invalidate();
        }

        /// <summary>Commits the user's changes to a row: a data row raises EndingEdit (which may
        /// cancel); the insertion row adds a new item to the data source.</summary>
        internal bool CommitRow(Row row)
        {
            if (!row._modified) return true;
            DataRow dataRow = row as DataRow;
            if (dataRow != null)
            {
                CancelEventArgs args = new CancelEventArgs();
                dataRow.RaiseEndingEdit(args);
                if (args.Cancel) return false;
                IEditableObject editable = dataRow.SourceObject as IEditableObject;
                if (editable != null) editable.EndEdit();
                row._modified = false;
                RefreshValues();
                return true;
            }
            if (row is InsertionRow) return CommitInsertion((InsertionRow)row);
            row._modified = false;
            return true;
        }

        private bool CommitInsertion(InsertionRow insertion)
        {
            if (_list == null) return false;
            _committing = true;
            try
            {
                object item;
                IBindingList bindingList = _list as IBindingList;
                if (bindingList != null && bindingList.AllowNew) item = bindingList.AddNew();
                else
                {
                    item = Activator.CreateInstance(ListBindingHelper.GetListItemType(_list));
                    _list.Add(item);
                }
                DataRow dataRow = new DataRow { SourceObject = item, _template = _dataRowTemplate };
                AttachRow(dataRow, true, false);
                if (AddingDataRow != null) AddingDataRow(this, new AddingDataRowEventArgs(dataRow));
                foreach (InsertionCell cell in insertion.Cells.OfType<InsertionCell>())
                    if (cell._hasValue && dataRow.Cells[cell.FieldName] != null && GetField(cell.FieldName) != null && !GetField(cell.FieldName).IsReadOnly)
                        dataRow.Cells[cell.FieldName].Value = cell.Value;
                CancelEventArgs args = new CancelEventArgs();
                dataRow.RaiseEndingEdit(args);
                int index = _list.IndexOf(item);
                ICancelAddNew cancelAddNew = _list as ICancelAddNew;
                if (args.Cancel)
                {
                    if (cancelAddNew != null) cancelAddNew.CancelNew(index);
                    else if (_list.Contains(item)) _list.Remove(item);
                    return false;
                }
                if (cancelAddNew != null) cancelAddNew.EndNew(index);
                IEditableObject editable = item as IEditableObject;
                if (editable != null) editable.EndEdit();
                dataRow._modified = false;
                _dataRows.Add(dataRow);
                ClearInsertion(insertion);
            }
            finally
            {
                _committing = false;
            }
            RebuildRows();
            return true;
        }

        private void ClearInsertion(InsertionRow insertion)
        {
            foreach (InsertionCell cell in insertion.Cells.OfType<InsertionCell>()) { cell._hasValue = false; cell.SetValueSilently(null); }
            insertion._modified = false;
        }

        internal void CancelRowEdit(Row row)
        {
            HideEditor();
            if (_view.IsCurrentCellInEditMode) _view.CancelEdit();
            InsertionRow insertion = row as InsertionRow;
            if (insertion != null) ClearInsertion(insertion);
            RefreshValues();
        }

        internal void RemoveDataRow(DataRow row)
        {
            System.Data.DataRowView view = row.SourceObject as System.Data.DataRowView;
            if (view != null) view.Delete();
            else if (_list != null) _list.Remove(row.SourceObject);
            if (_boundList == null) RebuildRows();
        }
        #endregion

        #region View
        private Row RowAt(int index) { return index >= 0 && index < _shown.Count ? _shown[index] : null; }

        private Cell CellAt(int rowIndex, int columnIndex)
        {
            Row row = RowAt(rowIndex);
            Column column = columnIndex >= 0 && columnIndex < _view.Columns.Count ? (Column)_view.Columns[columnIndex].Tag : null;
            return row == null || column == null ? null : row.Cells[column.FieldName];
        }

        /// <summary>Makes one view column per grid column, in VisibleIndex order (Mono's Tab follows
        /// the view's column indexes), with the column's title, width and visibility; true when
        /// the view's columns (and so its rows) were made anew.</summary>
        private bool SyncColumns()
        {
            List<Column> order = Columns.InOrder.ToList();
            bool same = _view.Columns.Count == order.Count;
            for (int i = 0; same && i < order.Count; i++)
                same = _view.Columns[i].Tag == order[i] && _view.Columns[i].GetType() == ViewColumnType(order[i]);
            _filling = true;
            try
            {
                if (!same)
                {
                    HideEditor();
                    _view.Rows.Clear();
                    _view.Columns.Clear();
                    foreach (Column column in order)
                    {
                        DataGridViewColumn viewColumn = (DataGridViewColumn)Activator.CreateInstance(ViewColumnType(column));
                        viewColumn.Tag = column;
                        viewColumn.Name = column.FieldName;
                        viewColumn.SortMode = DataGridViewColumnSortMode.Programmatic;
                        if (viewColumn is DataGridViewImageColumn)
                        {
                            viewColumn.DefaultCellStyle.NullValue = null;
                            ((DataGridViewImageColumn)viewColumn).ValuesAreIcons = column.DataType == typeof(Icon);
                            ((DataGridViewImageColumn)viewColumn).ImageLayout = DataGridViewImageCellLayout.Zoom;
                        }
                        _view.Columns.Add(viewColumn);
                    }
                }
                foreach (DataGridViewColumn viewColumn in _view.Columns)
                {
                    Column column = (Column)viewColumn.Tag;
                    viewColumn.HeaderText = column.Title;
                    viewColumn.MinimumWidth = Math.Max(2, Math.Min(column.MinWidth, column.Width));
                    viewColumn.Width = Math.Max(viewColumn.MinimumWidth, column.Width);
                    viewColumn.Visible = column.Visible;
                    // A read-only check box column is not toggled by the view (a click handler may flip it).
                    if (viewColumn is DataGridViewCheckBoxColumn) viewColumn.ReadOnly = column.ReadOnly;
                }
                foreach (DataGridViewColumn viewColumn in _view.Columns)
                    viewColumn.Frozen = ((Column)viewColumn.Tag).Fixed;
                foreach (DataGridViewColumn viewColumn in _view.Columns)
                {
                    Column column = (Column)viewColumn.Tag;
                    viewColumn.HeaderCell.SortGlyphDirection = !SortedColumns.Contains(column) ? SortOrder.None
                        : column._sortAscending ? SortOrder.Ascending : SortOrder.Descending;
                }
                ColumnManagerRow header = FixedHeaderRows.OfType<ColumnManagerRow>().FirstOrDefault();
                _view.ColumnHeadersVisible = header != null ? header.Visible : FixedHeaderRows.Count == 0;
                if (header != null && header.Height > 4)
                {
                    _view.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing;
                    _view.ColumnHeadersHeight = Math.Max(header.Height, 18);
                }
            }
            finally
            {
                _filling = false;
            }
            return !same;
        }

        private static Type ViewColumnType(Column column)
        {
            if (column.CellViewerManager == null && column.DataType == typeof(bool)) return typeof(DataGridViewCheckBoxColumn);
            if (column.CellViewerManager == null && (typeof(Image).IsAssignableFrom(column.DataType) || column.DataType == typeof(Icon)))
                return typeof(DataGridViewImageColumn);
            return typeof(DataGridViewTextBoxColumn);
        }

        /// <summary>Lists the rows to show (fixed header rows, groups or data rows, fixed footer
        /// rows) and fills the view with them, keeping the current row where it can.</summary>
        private void RefreshView()
        {
            if (_initCount > 0) return;
            if (_inViewEvent)
            {
                if (!_viewRefreshPosted && IsHandleCreated) { _viewRefreshPosted = true; BeginInvoke(new MethodInvoker(RefreshView)); }
                return;
            }
            _viewRefreshPosted = false;
            Cell editing = _editorCell;
            Row current = CurrentRow;
            int currentColumn = _view.CurrentCell == null ? -1 : _view.CurrentCell.ColumnIndex;
            object currentItem = current is DataRow ? ((DataRow)current).SourceObject : null;
            _shown.Clear();
            _shown.AddRange(FixedHeaderRows.Where(r => r.Visible && !(r is ColumnManagerRow) && !(r is GroupByRow)));
            if (Groups.Count > 0) AddGroups(Groups);
            else _shown.AddRange(_dataRows.Where(r => r.Visible));
            _shown.AddRange(FixedFooterRows.Where(r => r.Visible && !(r is ColumnManagerRow) && !(r is GroupByRow)));

            SyncColumns();
            _filling = true;
            try
            {
                HideEditor();
                _view.Rows.Clear();
                if (_view.Columns.Count > 0 && _shown.Count > 0)
                {
                    _view.Rows.Add(_shown.Count);
                    for (int i = 0; i < _shown.Count; i++)
                    {
                        Row row = _shown[i];
                        int height = row is DataRow && !row._heightSet && _dataRowTemplate != null ? _dataRowTemplate.Height : row.Height;
                        _view.Rows[i].Height = Math.Max(height, 4);
                        FillRow(i);
                    }
                }
            }
            finally
            {
                _filling = false;
            }
            Row again = currentItem == null ? (current != null && _shown.Contains(current) ? current : null)
                : _shown.OfType<DataRow>().FirstOrDefault(r => Equals(r.SourceObject, currentItem));
            if (again == null) again = _shown.FirstOrDefault(r => r is DataRow);
            if (again != null) SetCurrentCell(again, currentColumn);
            else OnViewCurrentCellChanged();
            if (editing != null && editing.ParentRow == CurrentRow) ReopenEditor(editing);
        }

        private void AddGroups(GroupList groups)
        {
            foreach (Group group in groups)
            {
                _shown.Add(group.HeaderRow);
                if (group.Groups.Count > 0) AddGroups(group.Groups);
                else _shown.AddRange(group._rows.Where(r => r.Visible));
                _shown.AddRange(group.FooterRows.Where(r => r.Visible));
            }
        }

        private void FillRow(int index)
        {
            Row row = _shown[index];
            DataGridViewRow viewRow = _view.Rows[index];
            GroupManagerRow groupRow = row as GroupManagerRow;
            bool titleDone = false;
            foreach (DataGridViewColumn viewColumn in _view.Columns)
            {
                Column column = (Column)viewColumn.Tag;
                object value = null;
                if (groupRow != null)
                {
                    if (!titleDone && viewColumn is DataGridViewTextBoxColumn && viewColumn.Visible) { value = groupRow.Group.Title; titleDone = true; }
                }
                else
                {
                    Cell cell = row.Cells[column.FieldName];
                    value = cell == null ? null : cell.Value;
                }
                if (value is DBNull) value = null;
                if (viewColumn is DataGridViewCheckBoxColumn && !(value is bool)) value = null;
                if (viewColumn is DataGridViewImageColumn && !(value is Image || value is Icon)) value = null;
                viewRow.Cells[viewColumn.Index].Value = value;
            }
        }

        /// <summary>Reads every shown row's values again (after an edit or a change of the data).</summary>
        private void RefreshValues()
        {
            if (_inViewEvent || _initCount > 0) { RefreshView(); return; }
            if (_view.Rows.Count != _shown.Count) { RefreshView(); return; }
            _filling = true;
            try { for (int i = 0; i < _shown.Count; i++) if (!(_view.IsCurrentCellInEditMode && _view.CurrentCell.RowIndex == i)) FillRow(i); }
            finally { _filling = false; }
            _view.Invalidate();
        }

        internal static string FormatValue(object value, string format)
        {
            if (value == null || value is DBNull) return string.Empty;
            IFormattable formattable = value as IFormattable;
            if (!string.IsNullOrEmpty(format) && formattable != null) return formattable.ToString(format, CultureInfo.CurrentCulture);
            return Convert.ToString(value, CultureInfo.CurrentCulture);
        }

        /// <summary>Display text of a cell, as the grid shows it.</summary>
        internal string GetDisplayText(Row row, Column column)
        {
            GroupManagerRow groupRow = row as GroupManagerRow;
            if (groupRow != null) return Columns.InOrder.FirstOrDefault(c => c.Visible) == column ? groupRow.Group.Title : string.Empty;
            Cell cell = row.Cells[column.FieldName];
            if (cell == null) return string.Empty;
            SummaryCell summary = cell as SummaryCell;
            string format = summary != null && summary.FormatSpecifier != null ? summary.FormatSpecifier : column.FormatSpecifier;
            if (column.CellViewerManager != null && row is DataRow) return FormatValue(cell.Value, format);
            if (cell.Value is Image || cell.Value is Icon) return string.Empty;
            return FormatValue(cell.Value, format);
        }

        internal IEnumerable<Row> ShownRows { get { return _shown; } }

        internal List<Row> GetSelectedRows()
        {
            return _view.SelectedRows.Cast<DataGridViewRow>().Select(r => r.Index).OrderBy(i => i)
                .Select(RowAt).Where(r => r != null).ToList();
        }

        internal void ClearSelection() { _view.ClearSelection(); }

        internal void SelectRow(Row row)
        {
            int index = _shown.IndexOf(row);
            if (index >= 0 && index < _view.Rows.Count) _view.Rows[index].Selected = true;
        }

        /// <summary>The look of a cell: its own, else its row's, its template cell's, the template row's, the column's.</summary>
        private void ResolveStyle(Row row, Column column, DataGridViewCellStyle style)
        {
            Cell cell = row.Cells[column.FieldName];
            DataRow template = row is DataRow ? _dataRowTemplate : null;
            Cell templateCell = template != null ? template.Cells[column.FieldName] : null;
            GridElement[] chain = { cell, row, templateCell, template, column };
            foreach (GridElement e in chain) if (e != null && !e._backColor.IsEmpty) { style.BackColor = e._backColor; break; }
            foreach (GridElement e in chain) if (e != null && !e._foreColor.IsEmpty) { style.ForeColor = e._foreColor; break; }
            foreach (GridElement e in chain) if (e != null && e._font != null) { style.Font = e._font; break; }
            if (row is SummaryRow || row is GroupManagerRow)
            {
                style.Font = new Font(style.Font ?? Font, FontStyle.Bold);
                if (row is GroupManagerRow && row._backColor.IsEmpty) style.BackColor = SystemColors.ControlLight;
            }
            switch (column.HorizontalAlignment)
            {
                case HorizontalAlignment.Left: style.Alignment = DataGridViewContentAlignment.MiddleLeft; break;
                case HorizontalAlignment.Center: style.Alignment = DataGridViewContentAlignment.MiddleCenter; break;
                case HorizontalAlignment.Right: style.Alignment = DataGridViewContentAlignment.MiddleRight; break;
                default:
                    if (IsNumericType(column.DataType)) style.Alignment = DataGridViewContentAlignment.MiddleRight;
                    break;
            }
        }
        #endregion

        #region View events
        private void WireView()
        {
            _view.CellFormatting += View_CellFormatting;
            _view.CellPainting += View_CellPainting;
            _view.CellBeginEdit += View_CellBeginEdit;
            _view.CellValueChanged += View_CellValueChanged;
            _view.CurrentCellDirtyStateChanged += (s, e) => { if (_view.CurrentCell is DataGridViewCheckBoxCell) _view.CommitEdit(DataGridViewDataErrorContexts.Commit); };
            _view.RowValidating += View_RowValidating;
            _view.CurrentCellChanged += (s, e) => { HideEditor(); OnViewCurrentCellChanged(); };
            _view.Leave += (s, e) => CommitLeftRow(CurrentRow);
            _view.HandleCreated += (s, e) => { if (_pendingCurrentRow != null) _view.BeginInvoke(new MethodInvoker(ShowPendingCurrentRow)); };
            _view.CellClick += View_CellClick;
            _view.CellDoubleClick += View_CellDoubleClick;
            _view.CellMouseDown += View_CellMouseDown;
            _view.ColumnHeaderMouseClick += View_ColumnHeaderMouseClick;
            _view.ColumnWidthChanged += View_ColumnWidthChanged;
            _view.Scroll += (s, e) => ReopenEditor(_editorCell);
            _view.DataError += (s, e) => { e.ThrowException = false; };
            // The docked view covers the whole grid and receives its mouse and key input. These
            // handlers raise the grid's own click, mouse and key events from the view's events;
            // without them, handlers attached to the GridControl would not run.
            _view.Click += (s, e) => OnClick(e);
            _view.DoubleClick += (s, e) => OnDoubleClick(e);
            _view.MouseClick += (s, e) => OnMouseClick(e);
            _view.MouseDoubleClick += (s, e) => OnMouseDoubleClick(e);
            _view.MouseDown += (s, e) => OnMouseDown(e);
            _view.MouseUp += (s, e) => OnMouseUp(e);
            _view.KeyDown += (s, e) => OnKeyDown(e);
            _view.KeyUp += (s, e) => OnKeyUp(e);
            _view.KeyPress += (s, e) => OnKeyPress(e);
        }

        protected override void OnContextMenuStripChanged(EventArgs e)
        {
            _view.ContextMenuStrip = ContextMenuStrip;
            base.OnContextMenuStripChanged(e);
        }

        protected override void OnFontChanged(EventArgs e)
        {
            _view.Font = Font;
            base.OnFontChanged(e);
        }

        private void ShowPendingCurrentRow()
        {
            Row row = _pendingCurrentRow;
            if (row != null) SetCurrentCell(row, -1);
        }

        /// <summary>Commits a row the user has left (another row made current, or the grid left):
        /// Mono's DataGridView raises no RowValidating.</summary>
        private void CommitLeftRow(Row left)
        {
            if (_filling || left == null || !left._modified || !(left == _insertionRow || _dataRows.Contains(left))) return;
            bool inViewEvent = _inViewEvent;
            _inViewEvent = inViewEvent || _view.IsHandleCreated;
            try { CommitRow(left); }
            finally { _inViewEvent = inViewEvent; }
        }

        private void OnViewCurrentCellChanged()
        {
            if (_filling) return;
            Row row = CurrentRow;
            if (row == _lastCurrentRow) return;
            if (_inListChanged)
            {
                // The list's CurrencyManager hears of the change after the grid: the new current
                // row is told once it has (a handler reading the binding's Current would fail now).
                if (_view.IsHandleCreated && !_currentRowPosted)
                {
                    _currentRowPosted = true;
                    _view.BeginInvoke(new MethodInvoker(() => { _currentRowPosted = false; OnViewCurrentCellChanged(); }));
                }
                return;
            }
            Row left = _lastCurrentRow;
            _lastCurrentRow = row;
            CommitLeftRow(left);
            DataRow dataRow = row as DataRow;
            if (dataRow != null && _dataSource != null && BindingContext != null && _list != null)
            {
                CurrencyManager manager = BindingContext[_dataSource, _dataMember] as CurrencyManager;
                int position = _list.IndexOf(dataRow.SourceObject);
                if (manager != null && position >= 0 && position < manager.Count && manager.Position != position) manager.Position = position;
            }
            if (CurrentRowChanged != null) CurrentRowChanged(this, EventArgs.Empty);
        }

        private void View_CellFormatting(object sender, DataGridViewCellFormattingEventArgs e)
        {
            Row row = RowAt(e.RowIndex);
            if (row == null || e.ColumnIndex < 0) return;
            Column column = (Column)_view.Columns[e.ColumnIndex].Tag;
            ResolveStyle(row, column, e.CellStyle);
            if (_view.Columns[e.ColumnIndex] is DataGridViewTextBoxColumn)
            {
                e.Value = GetDisplayText(row, column);
                e.FormattingApplied = true;
            }
        }

        private void View_CellPainting(object sender, DataGridViewCellPaintingEventArgs e)
        {
            Row row = RowAt(e.RowIndex);
            if (row == null || e.ColumnIndex < 0 || !(row is DataRow)) return;
            Column column = (Column)_view.Columns[e.ColumnIndex].Tag;
            if (column.CellViewerManager == null) return;
            e.PaintBackground(e.ClipBounds, (e.State & DataGridViewElementStates.Selected) != 0);
            Cell cell = row.Cells[column.FieldName];
            column.CellViewerManager.Paint(e.Graphics, e.CellBounds, cell == null ? null : cell.Value);
            e.Handled = true;
        }

        private void View_CellBeginEdit(object sender, DataGridViewCellCancelEventArgs e)
        {
            Cell cell = CellAt(e.RowIndex, e.ColumnIndex);
            PropertyDescriptor field = cell == null ? null : GetField(cell.FieldName);
            bool editable = (cell is DataCell && field != null && !field.IsReadOnly) || cell is InsertionCell;
            if (!editable || cell.ReadOnly) { e.Cancel = true; return; }
            Column column = (Column)_view.Columns[e.ColumnIndex].Tag;
            if (column.CellEditorManager != null)
            {
                e.Cancel = true;
                ShowEditor(cell, column.CellEditorManager, _view.GetCellDisplayRectangle(e.ColumnIndex, e.RowIndex, false));
            }
        }

        private void View_CellClick(object sender, DataGridViewCellEventArgs e)
        {
            Cell clicked = CellAt(e.RowIndex, e.ColumnIndex);
            Cell templateCell = clicked != null && clicked.ParentRow is DataRow ? _dataRowTemplate.Cells[clicked.FieldName] : null;
            if (templateCell != null) templateCell.RaiseClick(clicked);
            if (e.RowIndex < 0 || e.ColumnIndex < 0 || ReadOnly || _view.IsCurrentCellInEditMode) return;
            if (_view.CurrentCell != null && _view.CurrentCell.RowIndex == e.RowIndex && _view.CurrentCell.ColumnIndex == e.ColumnIndex)
                _view.BeginEdit(true);
        }

        private void View_CellValueChanged(object sender, DataGridViewCellEventArgs e)
        {
            if (_filling || e.RowIndex < 0 || e.ColumnIndex < 0) return;
            Cell cell = CellAt(e.RowIndex, e.ColumnIndex);
            if (cell == null || !(cell is DataCell || cell is InsertionCell)) return;
            _inViewEvent = true;
            try { cell.Value = _view.Rows[e.RowIndex].Cells[e.ColumnIndex].Value; }
            finally { _inViewEvent = false; }
        }

        private void View_RowValidating(object sender, DataGridViewCellCancelEventArgs e)
        {
            Row row = RowAt(e.RowIndex);
            if (row == null || !row._modified || _filling) return;
            _inViewEvent = true;
            try { if (!CommitRow(row)) e.Cancel = true; }
            finally { _inViewEvent = false; }
        }

        private void View_CellDoubleClick(object sender, DataGridViewCellEventArgs e)
        {
            Cell cell = CellAt(e.RowIndex, e.ColumnIndex);
            if (cell == null || !(cell.ParentRow is DataRow)) return;
            Cell templateCell = _dataRowTemplate.Cells[cell.FieldName];
            if (templateCell != null) templateCell.RaiseDoubleClick(cell);
        }

        private void View_CellMouseDown(object sender, DataGridViewCellMouseEventArgs e)
        {
            if (e.Button != MouseButtons.Right || e.RowIndex < 0 || e.ColumnIndex < 0) return;
            if (_view.CurrentCell == null || _view.CurrentCell.RowIndex != e.RowIndex)
                _view.CurrentCell = _view.Rows[e.RowIndex].Cells[e.ColumnIndex];
        }

        private void View_ColumnHeaderMouseClick(object sender, DataGridViewCellMouseEventArgs e)
        {
            if (e.Button != MouseButtons.Left || e.ColumnIndex < 0) return;
            Column column = (Column)_view.Columns[e.ColumnIndex].Tag;
            bool ascending = !(SortedColumns.Count == 1 && SortedColumns[0] == column && column._sortAscending);
            _inViewEvent = true;
            try
            {
                var columns = SortedColumns.ToList();
                foreach (Column c in columns) SortedColumns.Remove(c);
                SortedColumns.Add(column, ascending);
            }
            finally { _inViewEvent = false; }
        }

        private void View_ColumnWidthChanged(object sender, DataGridViewColumnEventArgs e)
        {
            if (_filling) return;
            Column column = (Column)e.Column.Tag;
            _filling = true;
            try { column.Width = e.Column.Width; }
            finally { _filling = false; }
            ReopenEditor(_editorCell);
        }
        #endregion

        #region Cell editors
        /// <summary>Places the column's editor control over the cell with the cell's value; what
        /// the user picks there is written back to the cell.</summary>
        private void ShowEditor(Cell cell, Editors.CellEditorManager manager, Rectangle bounds)
        {
            HideEditor();
            Control control = manager.TemplateControl;
            PropertyDescriptor property = TypeDescriptor.GetProperties(control)[manager.PropertyName];
            if (property == null) return;
            if (control.Parent != _view) _view.Controls.Add(control);
            control.Bounds = bounds;
            property.SetValue(control, ConvertValue(cell.Value, property.PropertyType));
            if (_hookedEditors.Add(control)) property.AddValueChanged(control, Editor_ValueChanged);
            _editorControl = control;
            _editorProperty = property;
            _editorCell = cell;
            control.Visible = true;
            control.BringToFront();
            control.Focus();
        }

        private void Editor_ValueChanged(object sender, EventArgs e)
        {
            if (sender != _editorControl || _editorCell == null) return;
            WriteEditorValue();
        }

        private void WriteEditorValue()
        {
            object value = _editorProperty.GetValue(_editorControl);
            if (Equals(value, _editorCell.Value)) return;
            _inViewEvent = true;
            try { _editorCell.Value = value; }
            finally { _inViewEvent = false; }
        }

        /// <summary>Places the editor over its cell again once the view has moved it (a refresh, a
        /// column resized, a scroll); it stays hidden when the cell is out of view.</summary>
        private void ReopenEditor(Cell cell)
        {
            HideEditor();
            int row = cell == null ? -1 : _shown.IndexOf(cell.ParentRow);
            DataGridViewColumn viewColumn = row < 0 ? null : _view.Columns.Cast<DataGridViewColumn>().FirstOrDefault(c => ((Column)c.Tag).FieldName == cell.FieldName);
            if (viewColumn == null || cell.ReadOnly || ((Column)viewColumn.Tag).CellEditorManager == null) return;
            Rectangle bounds = _view.GetCellDisplayRectangle(viewColumn.Index, row, false);
            if (!bounds.IsEmpty) ShowEditor(cell, ((Column)viewColumn.Tag).CellEditorManager, bounds);
        }

        private void HideEditor()
        {
            if (_editorControl == null) return;
            Control control = _editorControl;
            if (_editorCell != null) WriteEditorValue();
            _editorControl = null;
            _editorCell = null;
            control.Visible = false;
        }
        #endregion

        #region Values
        /// <summary>Turns a value (typed text, a picked item) into the type of the field it goes to.</summary>
        internal static object ConvertValue(object value, Type type)
        {
            Type target = Nullable.GetUnderlyingType(type) ?? type;
            bool nullable = !type.IsValueType || Nullable.GetUnderlyingType(type) != null;
            string text = value as string;
            if (text != null && target != typeof(string) && text.Trim().Length == 0) value = null;
            if (value == null || value is DBNull) return nullable ? null : Activator.CreateInstance(target);
            if (target.IsInstanceOfType(value)) return value;
            if (target == typeof(string)) return Convert.ToString(value, CultureInfo.CurrentCulture);
            if (text != null)
            {
                text = text.Trim();
                if (target.IsEnum) return Enum.Parse(target, text, true);
                if (target == typeof(DateTime)) return DateTime.Parse(text, CultureInfo.CurrentCulture);
                if (target == typeof(bool)) return text == "1" || bool.Parse(text);
                if (IsNumericType(target))
                    return Convert.ChangeType(decimal.Parse(text, NumberStyles.Any, CultureInfo.CurrentCulture), target, CultureInfo.CurrentCulture);
            }
            if (target.IsEnum) return Enum.ToObject(target, value);
            if (value is IConvertible && typeof(IConvertible).IsAssignableFrom(target)) return Convert.ChangeType(value, target, CultureInfo.CurrentCulture);
            TypeConverter converter = TypeDescriptor.GetConverter(target);
            return converter.CanConvertFrom(value.GetType()) ? converter.ConvertFrom(null, CultureInfo.CurrentCulture, value) : value;
        }
        #endregion
    }
}
