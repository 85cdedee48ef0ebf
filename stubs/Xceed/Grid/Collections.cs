// Stand-in for the commercial Xceed grid control library, built on Windows Forms:
// the collections of columns, rows, cells and groups of a GridControl.
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;

namespace Xceed.Grid.Collections
{
    public class ColumnList : Collection<Column>
    {
        private readonly GridControl _grid;
        private readonly List<Column> _order = new List<Column>();

        internal ColumnList(GridControl grid) { _grid = grid; }

        /// <summary>The column of that field name, or null.</summary>
        public Column this[string fieldName] { get { return this.FirstOrDefault(c => c.FieldName == fieldName); } }

        internal int OrderOf(Column column) { return _order.IndexOf(column); }
        internal IEnumerable<Column> InOrder { get { return _order; } }

        internal void Move(Column column, int index)
        {
            _order.Remove(column);
            _order.Insert(Math.Max(0, Math.Min(index, _order.Count)), column);
        }

        protected override void InsertItem(int index, Column item)
        {
            base.InsertItem(index, item);
            item._grid = _grid;
            _order.Add(item);
            if (item._pendingVisibleIndex >= 0) Move(item, item._pendingVisibleIndex);
            _grid.OnColumnsChanged();
        }

        protected override void RemoveItem(int index)
        {
            Column item = this[index];
            base.RemoveItem(index);
            item._grid = null;
            _order.Remove(item);
            _grid.OnColumnsChanged();
        }

        protected override void ClearItems()
        {
            foreach (Column c in this) c._grid = null;
            base.ClearItems();
            _order.Clear();
            _grid.OnColumnsChanged();
        }

        protected override void SetItem(int index, Column item) { RemoveItem(index); InsertItem(index, item); }
    }

    public class CellList : Collection<Cell>
    {
        private readonly Row _row;
        internal CellList(Row row) { _row = row; }

        /// <summary>The cell of that field name, or null.</summary>
        public Cell this[string fieldName] { get { return this.FirstOrDefault(c => c.FieldName == fieldName); } }

        protected override void InsertItem(int index, Cell item) { base.InsertItem(index, item); item.ParentRow = _row; }
        protected override void SetItem(int index, Cell item) { base.SetItem(index, item); item.ParentRow = _row; }
    }

    /// <summary>Rows the grid shows above or below its data rows (or the footer rows of a group).</summary>
    public class RowList : Collection<Row>
    {
        private readonly GridControl _grid;
        internal RowList(GridControl grid) { _grid = grid; }

        public void AddRange(Row[] rows) { foreach (Row r in rows) Add(r); }

        protected override void InsertItem(int index, Row item)
        {
            base.InsertItem(index, item);
            if (_grid != null) _grid.AttachRow(item, true);
        }

        protected override void RemoveItem(int index)
        {
            Row item = this[index];
            base.RemoveItem(index);
            if (_grid != null) _grid.AttachRow(item, false);
        }

        protected override void ClearItems()
        {
            var items = this.ToList();
            base.ClearItems();
            if (_grid != null) foreach (Row r in items) _grid.AttachRow(r, false);
        }

        protected override void SetItem(int index, Row item) { RemoveItem(index); InsertItem(index, item); }
    }

    public class ReadOnlyDataRowList : ReadOnlyCollection<DataRow>
    {
        internal ReadOnlyDataRowList(IList<DataRow> rows) : base(rows) { }
    }

    public class GroupList : Collection<Group>
    {
        private readonly Action _changed;
        internal GroupList(Action changed = null) { _changed = changed; }

        protected override void InsertItem(int index, Group item) { base.InsertItem(index, item); if (_changed != null) _changed(); }
        protected override void RemoveItem(int index) { base.RemoveItem(index); if (_changed != null) _changed(); }
        protected override void ClearItems() { base.ClearItems(); if (_changed != null) _changed(); }
        protected override void SetItem(int index, Group item) { base.SetItem(index, item); if (_changed != null) _changed(); }
    }

    /// <summary>The columns the data rows are sorted by, first one first.</summary>
    public class SortedColumnList : IEnumerable<Column>
    {
        private readonly GridControl _grid;
        private readonly List<Column> _columns = new List<Column>();
        internal SortedColumnList(GridControl grid) { _grid = grid; }

        public int Count { get { return _columns.Count; } }
        public Column this[int index] { get { return _columns[index]; } }

        public void Add(string fieldName, bool ascending)
        {
            Column column = _grid.Columns[fieldName];
            if (column == null) throw new ArgumentException("No column named " + fieldName, "fieldName");
            Add(column, ascending);
        }

        public void Add(Column column, bool ascending)
        {
            _columns.Remove(column);
            column._sortAscending = ascending;
            _columns.Add(column);
            _grid.OnSortChanged();
        }

        public void Remove(Column column) { _columns.Remove(column); _grid.OnSortChanged(); }
        public void Clear() { _columns.Clear(); _grid.OnSortChanged(); }

        public IEnumerator<Column> GetEnumerator() { return _columns.GetEnumerator(); }
        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    /// <summary>The rows the user has selected.</summary>
    public class SelectedRowList : IEnumerable<Row>
    {
        private readonly GridControl _grid;
        internal SelectedRowList(GridControl grid) { _grid = grid; }

        public int Count { get { return _grid.GetSelectedRows().Count; } }
        public Row this[int index] { get { return _grid.GetSelectedRows()[index]; } }
        public void Clear() { _grid.ClearSelection(); }
        public void Add(Row row) { _grid.SelectRow(row); }

        public IEnumerator<Row> GetEnumerator() { return _grid.GetSelectedRows().GetEnumerator(); }
        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }
}
