using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using Xceed.Grid;

using Adv = Obtaza.Windows.Forms.XGrid;

namespace Obtaza.PrideLia.UI.Grids
{
    /// <summary>
    /// The add-on's list grid: the library grid with amount columns, grouping with group totals,
    /// a copy menu and row and column fitting.
    /// </summary>
    public class XGridBase : Adv.XGridBase
    {
        #region Fields
        /// <summary>The next visible position, for derived grids that show their columns in order.</summary>
        protected int _index;

        private readonly List<string> _amountColumns = new List<string>();
        private bool _groupSummaryRow;
        private Color _groupByRowBaseColor = Color.Empty;
        private EventHandler<Adv.DeleteRowEventArgs> _rowDelete;
        #endregion

        #region Events
        /// <summary>Raised after a click has flipped the check box of the column given to SubscribeForEasyCheckBoxColum.</summary>
        public event EasyCheckBoxColumnClickEventHandler EasyCheckBoxColumnClick;
        #endregion

        #region Public members...
        /// <summary>Gets or sets whether the group-by row above the column headers shows.</summary>
        public bool GroupByRowVisible
        {
            get
            {
                foreach (Row row in FixedHeaderRows)
                    if (row is GroupByRow) return row.Visible;
                return false;
            }
            set
            {
                foreach (Row row in FixedHeaderRows)
                    if (row is GroupByRow) row.Visible = value;
            }
        }

        /// <summary>Gets or sets whether each group gets a footer with the totals of its amount columns; set it before GroupBy.</summary>
        public bool GroupSummaryRow
        {
            get { return _groupSummaryRow; }
            set { _groupSummaryRow = value; }
        }

        /// <summary>Gets or sets the colour of the group-by row above the column headers.</summary>
        public Color GroupByRowBaseColor
        {
            get { return _groupByRowBaseColor; }
            set
            {
                _groupByRowBaseColor = value;
                foreach (Row row in FixedHeaderRows)
                    if (row is GroupByRow) row.BackColor = value;
            }
        }

        /// <summary>Shows a right-aligned column of amounts with two decimals.</summary>
        public Column ShowAmountColumn(string fieldName, int visibleIndex, string title, int width)
        {
            return ShowAmountColumn(fieldName, visibleIndex, title, width, 2);
        }

        /// <summary>Shows a right-aligned column of amounts with the given number of decimals.</summary>
        public Column ShowAmountColumn(string fieldName, int visibleIndex, string title, int width, int decimals)
        {
            Column col = ShowColumn(fieldName, visibleIndex, title, width);
            col.FormatSpecifier = decimals > 0 ? "#,##0." + new string('0', decimals) : "#,##0";
            col.HorizontalAlignment = Xceed.Grid.HorizontalAlignment.Right;
            _amountColumns.Add(fieldName);
            return col;
        }

        /// <summary>Shows a narrow, untitled, read-only column of row icons.</summary>
        public void ShowIconColumn(string fieldName, int visibleIndex)
        {
            Column col = ShowColumn(fieldName, visibleIndex, string.Empty, 22);
            col.ReadOnly = true;
            col.HorizontalAlignment = Xceed.Grid.HorizontalAlignment.Center;
        }

        /// <summary>Shows the column headers in bold, centred and wrapped on two lines.</summary>
        public void FormatColumnManagerRow()
        {
            ColumnManagerRow header = GetColumnManagerRow();
            header.Font = new Font(Font, FontStyle.Bold);
            header.Height = 34;
            header.ReportStyle.Font = header.Font;
            header.ReportStyle.WordWrap = true;
            header.ReportStyle.HorizontalAlignment = Xceed.Grid.HorizontalAlignment.Center;
            header.ReportStyle.VerticalAlignment = Xceed.Grid.VerticalAlignment.Center;
            header.ReportStyle.RepeatOnEachPage = true;
        }

        /// <summary>Adds the row where the user types a new row (below the column headers).</summary>
        public void InitializeInsertionRow()
        {
            InitializeInsertionRow(true);
        }

        /// <summary>Adds the insertion row, shown or hidden.</summary>
        public void InitializeInsertionRow(bool visible)
        {
            GetColumnManagerRow();
            InsertionRow row = new InsertionRow();
            InsertionRow = row;
            row.Visible = visible;
        }

        /// <summary>Shows another list (or table) with no key row to keep current.</summary>
        public void RefreshGrid(object dataSource)
        {
            RefreshGrid(dataSource, string.Empty);
        }

        /// <summary>Ends the cell edit in progress and commits the row being edited.</summary>
        public void EndEdits()
        {
            EndEdit();
        }

        /// <summary>Gets a field of a row as a whole number (0 when empty).</summary>
        public int GetCellValueAsInteger(string fieldName, Xceed.Grid.DataRow row)
        {
            return Convert.ToInt32(GetCellValue(fieldName, row));
        }

        /// <summary>Gets a field of a row as a date (DateTime.MinValue when empty).</summary>
        public DateTime GetCellValueAsDate(string fieldName, Xceed.Grid.DataRow row)
        {
            return Convert.ToDateTime(GetCellValue(fieldName, row));
        }

        /// <summary>Adds a sort level after those the grid has.</summary>
        public void AppendSortedColumn(string fieldName, bool ascending)
        {
            SortedColumns.Add(fieldName, ascending);
        }

        /// <summary>Makes a click on a check box cell of the field flip it at once, then raises EasyCheckBoxColumnClick.</summary>
        public void SubscribeForEasyCheckBoxColum(string fieldName)
        {
            // The column stays closed to the editor, so only the click below flips the value.
            Columns[fieldName].ReadOnly = true;
            DataRowTemplate.Cells[fieldName].Click += EasyCheckBoxCell_Click;
        }

        /// <summary>Lets the handler delete the current row when the user presses Delete; the grid removes it unless the handler set Handled.</summary>
        public void SubscribeToRowDeleteEvent(EventHandler<Adv.DeleteRowEventArgs> handler)
        {
            _rowDelete = handler;
        }

        /// <summary>Groups the rows by a field, as a further level of the grouping there is.</summary>
        public void GroupBy(string fieldName)
        {
            GroupBy(fieldName, true);
        }

        /// <summary>Removes every grouping level.</summary>
        public void ClearGrouping()
        {
            GroupTemplates.Clear();
        }

        /// <summary>Groups the rows by a field, with a totals footer per group when GroupSummaryRow
        /// is set; append false drops the grouping there was first.</summary>
        public void GroupBy(string fieldName, bool append)
        {
            if (!append) GroupTemplates.Clear();
            Group group = new Group(fieldName);
            if (_groupSummaryRow)
            {
                SummaryRow footer = new SummaryRow();
                foreach (string amount in _amountColumns)
                {
                    SummaryCell cell = new SummaryCell(amount);
                    cell.StatFunction = StatFunction.Sum;
                    cell.FormatSpecifier = "#,##0.00";
                    footer.Cells.Add(cell);
                }
                group.FooterRows.Add(footer);
            }
            GroupTemplates.Add(group);
            UpdateGrouping();
        }

        /// <summary>Adds the right-click menu that copies the current row to the clipboard.</summary>
        public void InitializeBaseContextMenu()
        {
            ContextMenuStrip menu = new ContextMenuStrip();
            menu.Items.Add("Copy Row", null, delegate
            {
                if (!IsCurrentRowDataRow()) return;
                List<string> values = new List<string>();
                foreach (Column col in Columns)
                    if (col.Visible) values.Add(GetCellValueAsString(col.FieldName, CurrentRow));
                Clipboard.SetText(string.Join("\t", values.ToArray()));
            });
            ContextMenuStrip = menu;
        }

        /// <summary>Adds an item at the foot of the right-click menu.</summary>
        public ToolStripMenuItem AddContextMenuItem(string text, EventHandler onClick)
        {
            ToolStripMenuItem item = new ToolStripMenuItem(text, null, onClick);
            GetContextMenu().Items.Add(item);
            return item;
        }

        /// <summary>Adds a separator line at the foot of the right-click menu.</summary>
        public void AddContextMenuSeparator()
        {
            GetContextMenu().Items.Add(new ToolStripSeparator());
        }

        /// <summary>Puts every data row back to the template's height (true) or fits the rows to their text (false).</summary>
        public void ResizeRows(bool defaultHeight)
        {
            if (!defaultHeight)
            {
                ResizeRows();
                return;
            }
            foreach (DataRow row in DataRows)
                row.Height = DataRowTemplate.Height;
        }

        /// <summary>Makes each data row as high as the longest text of its visible cells needs.</summary>
        public void ResizeRows()
        {
            foreach (DataRow row in DataRows)
            {
                int height = 20;
                foreach (Column col in Columns)
                {
                    if (!col.Visible) continue;
                    Size size = TextRenderer.MeasureText(GetCellValueAsString(col.FieldName, row), row.Font, new Size(col.Width, 0), TextFormatFlags.WordBreak);
                    if (size.Height + 6 > height) height = size.Height + 6;
                }
                row.Height = height;
            }
        }

        /// <summary>Makes each visible column as wide as its title and its longest value need.</summary>
        public void ResizeColums()
        {
            foreach (Column col in Columns)
            {
                if (!col.Visible) continue;
                int width = TextRenderer.MeasureText(col.Title, Font).Width;
                foreach (DataRow row in DataRows)
                {
                    int cellWidth = TextRenderer.MeasureText(GetCellValueAsString(col.FieldName, row), Font).Width;
                    if (cellWidth > width) width = cellWidth;
                }
                col.Width = width + 12;
            }
        }

        /// <summary>Writes the grid to an Excel (XML spreadsheet) file, named with the time of the
        /// export when asked, and opens it in Excel.</summary>
        public void ExportToExcel(string baseFileName, bool addTimeStamp)
        {
            string fileName = addTimeStamp ? string.Format("{0}_{1}", baseFileName, DateTime.Now.ToString("yyyy.MM.dd_HH.mm.ss")) : baseFileName;
            new XLGridExporter().ExportExcelXML(this, fileName + ".xml");
        }
        #endregion...

        #region Protected Methods
        protected override void OnKeyDown(KeyEventArgs e)
        {
            base.OnKeyDown(e);
            if (e.KeyCode != Keys.Delete || _rowDelete == null || !IsCurrentRowDataRow()) return;
            Xceed.Grid.DataRow row = CurrentDataRow;
            Adv.DeleteRowEventArgs args = new Adv.DeleteRowEventArgs();
            _rowDelete(row, args);
            if (!args.Handled) row.Remove();
            e.Handled = true;
        }
        #endregion

        #region Private Methods
        /// <summary>The column header row, added at the top when the grid has none.</summary>
        private ColumnManagerRow GetColumnManagerRow()
        {
            foreach (Row row in FixedHeaderRows)
                if (row is ColumnManagerRow) return (ColumnManagerRow)row;
            ColumnManagerRow header = new ColumnManagerRow();
            FixedHeaderRows.Insert(0, header);
            return header;
        }

        private ContextMenuStrip GetContextMenu()
        {
            if (ContextMenuStrip == null) ContextMenuStrip = new ContextMenuStrip();
            return ContextMenuStrip;
        }

        private void EasyCheckBoxCell_Click(object sender, EventArgs e)
        {
            Cell cell = (Cell)sender;
            cell.Value = !(cell.Value is bool && (bool)cell.Value);
            if (EasyCheckBoxColumnClick != null) EasyCheckBoxColumnClick(this, EventArgs.Empty);
        }
        #endregion
    }
}
