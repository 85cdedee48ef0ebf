/*
 * Shows a transaction enquiry table whose columns come from TransactionEnquriyManager at run time,
 * with one grid column for each table column except ShopID. RefreshGrid loads the data, hides
 * amount columns whose total is zero and switches between a per-date view grouped by restaurant
 * and a date-range view. ResizeColums divides the grid width among the visible columns after each
 * refresh and on every Resize.
 */
using System;
using System.Data;
using Xceed.Grid;
using Obtaza.PrideLia.UI.Grids;
using Obtaza.PrideLia.Retail.BusinessObjects;
using Obtaza.PrideLia.Resources;
using Xceed.Utils.Collections;

namespace Obtaza.PrideLia.Retail.UI.Grids {
    public class TransactionEnquriyGrid : XGridBase {

        public void InitializeGrid() {
            _disableAutoResize = true;
            IsReadOnly = true;
            GroupSummaryRow = true;

            // Columns are created by name from this table, and RefreshGrid looks them up by name,
            // so any table refreshed later must have the same columns.
            DataTable dt = TransactionEnquriyManager.CreateDataTable();

            InitializeGrid(dt, "Restaurant");
            GroupByRowVisible = true;
            int x = 0;
            foreach (DataColumn dc in dt.Columns) {
                if (dc.ColumnName != "ShopID") {
                    // Double columns become amount columns; every header is the same as its column
                    // name.
                    if (dc.DataType == typeof(double)) { ShowAmountColumn(dc.ColumnName, x++, dc.ColumnName, 90); } else { ShowColumn(dc.ColumnName, x++, dc.ColumnName, 90); }
                    if (dc.ColumnName == "Total Net Sales" || dc.ColumnName == "Total Tax Sales" || dc.ColumnName == "Total Gross Sales" || dc.ColumnName == "Total Product Net Sales" || dc.ColumnName == "Total Product Tax Sales" || dc.ColumnName == "Total Non-Product Net Sales" || dc.ColumnName == "Total Non-Product Tax Sales") {
                        Columns[dc.ColumnName].ForeColor = System.Drawing.Color.Blue;
                    } else if (dc.ColumnName == "Total Lodgements") {
                        Columns[dc.ColumnName].ForeColor = System.Drawing.Color.Red;
                    } else if (dc.ColumnName == "Till Difference") {
                        Columns[dc.ColumnName].ForeColor = System.Drawing.Color.DarkRed;
                    }

                }
            }
            InitializeSummaryRow("N2");
            foreach (DataColumn dc in dt.Columns) {
                if (dc.ColumnName != "ShopID" && dc.DataType == typeof(double)) {
                    FormatSummaryCell(dc.ColumnName); ;
                }
            }
            InitializeBaseContextMenu();
            AppendSortedColumn("ShopID", true);
            AppendSortedColumn("Date From", false);

            this.Resize += new EventHandler(TransactionEnquriyGrid_Resize);
        }
        void TransactionEnquriyGrid_Resize(object sender, EventArgs e) {
            ResizeColums();
        }

        public void RefreshGrid(DataTable dataSource, bool detailed) {
            base.RefreshGrid(dataSource, "TransactionDate");
            foreach (DataColumn dc in dataSource.Columns) {
                if (dc.ColumnName != "ShopID" && dc.DataType == typeof(double)) {
                    Columns[dc.ColumnName].Visible = (Convert.ToDouble(SummaryRow.Cells[dc.ColumnName].Value) != 0);

                }
            }

            // Detailed data has one date per row, so Date From is retitled and Date To is hidden;
            // a later non-detailed refresh restores both and removes the grouping.
            if (detailed) {
                Columns["Date From"].Title = "Transaction Date";
                Columns["Date To"].Visible = false;
                GroupBy("Restaurant", false);
            } else {
                Columns["Date From"].Title = "Date From";
                Columns["Date To"].Visible = true;
                ClearGrouping();
            }
            ResizeColums();
        }

        public void ResizeColums() {
            try {
                // The available width is the grid width minus the row selector, a fixed 27, and 25
                // for each group level. For example, width 800, a selector of 20 and one group
                // give 800-20-27-25 = 728; with 8 visible columns each gets 91.
                int w = this.Width - RowSelectorPane.Width - 27;
                w -= 25 * GroupTemplates.Count;
                if (String.IsNullOrEmpty(_fillColumnName)) {
                    int c = 0;
                    foreach (Column col in Columns) { if (col.Visible) { c++; } }
                    // If no column is visible, c is 0, the division throws, and the empty catch
                    // leaves every width unchanged.
                    w = w / c;
                    foreach (Column col in Columns) {
                        if (col.Visible) { col.Width = w; }
                    }
                } else {
                    foreach (Column col in Columns) {
                        if (col.Visible == true) {
                            if (col.FieldName != _fillColumnName) {
                                if (col.GetType() == typeof(DataBoundColumn)) {
                                    if (((DataBoundColumn)col).Linked == true) {
                                        w -= col.Width;
                                    }
                                } else {
                                    w -= col.Width;
                                }
                            }
                        }
                    }

                    Column targetColumn = Columns[_fillColumnName];

                    // A negative remainder is replaced by the fill column's minimum width, which
                    // then becomes its width when the maximum allows it; a remainder above the
                    // minimum is used as it is.
                    if (w < 0) { w = targetColumn.MinWidth; }
                    if (w > targetColumn.MinWidth) {
                        targetColumn.Width = w;
                    } else {
                        if (w <= targetColumn.MaxWidth) {
                            targetColumn.Width = w;
                        } else {
                            targetColumn.Width = targetColumn.MinWidth;
                        }
                    }
                }
            }
            catch (Exception) {
            }
        }

    }
}
