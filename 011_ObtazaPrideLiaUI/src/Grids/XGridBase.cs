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

        /// <summary>Shows a right-aligned column of amounts with two decimals.</summary>
        public Column ShowAmountColumn(string fieldName, int visibleIndex, string title, int width)
        {
            Column col = ShowColumn(fieldName, visibleIndex, title, width);
            col.FormatSpecifier = "#,##0.00";
            col.HorizontalAlignment = Xceed.Grid.HorizontalAlignment.Right;
            _amountColumns.Add(fieldName);
            return col;
        }

        /// <summary>Groups the rows by a field, with a totals footer per group when GroupSummaryRow is set.</summary>
        public void GroupBy(string fieldName)
        {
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
        #endregion...
    }
}
