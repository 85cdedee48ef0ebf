/*
 * Checks the transaction enquiry and the daily summary over two imported days, first as data
 * tables and then through the enquiry and summary grids hosted on a shown form. Each grid test
 * loads a table, changes the selection or the data, refreshes, and checks which row is current or
 * which rows remain. Every day carries the same sales lines, so row 0 gives the per-day figures.
 */
using System;
using System.Data;
using System.Windows.Forms;
using Obtaza.PrideLia.Retail;
using Obtaza.PrideLia.Retail.UI.Grids;
using Xunit;

namespace Obtaza.Tests.Retail
{
    [Collection("Shell component")]
    public class EnquiryTests : RetailTestBase
    {
        [Fact]
        public void EnquiryByDayAndShopSummary()
        {
            Import(new[] { _day1, _day2 }, 20);

            DataTable enquiry = TransactionEnquriyManager.Select(_shop.ShopID, _day1, _day2, TransactionTypeEnum.Any, true);
            Assert.Equal(2, enquiry.Rows.Count);
            // 100 is the food net: 120 gross less 20 tax.
            Assert.Equal(100.0, Convert.ToDouble(enquiry.Rows[0]["Food Sales"]));
            // 108 is the gross of food 120 and drink -12.
            Assert.Equal(108.0, Convert.ToDouble(enquiry.Rows[0][TransactionEnquriyManager.FIELD_TotalGrossSales]));
            // 105 is cash 60 plus card 45.
            Assert.Equal(105.0, Convert.ToDouble(enquiry.Rows[0]["Total Lodgements"]));

            DataTable summary = TransactionManager.GetTransactionSummary(_shop.ShopID, _day1, _day2, true);
            Assert.Equal(2, summary.Rows.Count);
            Assert.Equal(108.0, Convert.ToDouble(summary.Rows[0]["SalesGrossValue"]));
            // -3 matches the 105 lodged less the 108 gross sales.
            Assert.Equal(-3.0, Convert.ToDouble(summary.Rows[0]["TillDifference"]));
        }

        [Fact]
        public void EnquiryGridRefreshesWithADataRowSelected()
        {
            Import(new[] { _day1, _day2 }, 20);
            using (Form form = new Form())
            {
                TransactionEnquriyGrid grid = new TransactionEnquriyGrid();
                form.Controls.Add(grid);
                form.Show();
                grid.InitializeGrid();
                grid.RefreshGrid(TransactionEnquriyManager.Select(_shop.ShopID, _day1, _day2, TransactionTypeEnum.Any, true), true);
                // The second data row is made current before the refresh, so the refresh has to
                // cope with a selection that may disappear.
                grid.CurrentRow = grid.DataRows[1];

                // With false this query returns a single row, and the test requires the current
                // row to move to that row rather than stay on the one that has gone.
                grid.RefreshGrid(TransactionEnquriyManager.Select(_shop.ShopID, _day1, _day2, TransactionTypeEnum.Any, false), false);
                Assert.Equal(1, grid.DataRows.Count);
                Assert.Same(grid.DataRows[0], grid.CurrentDataRow);
            }
        }

        /// <summary>As the pending summary's Delete Transactions does with the selected row.</summary>
        [Fact]
        public void PendingDayIsDeletedFromTheSummaryRow()
        {
            Import(new[] { _day1, _day2 }, 20);
            using (Form form = new Form())
            {
                TransactionSummaryGrid grid = new TransactionSummaryGrid();
                form.Controls.Add(grid);
                form.Show();
                grid.InitializeGrid();
                // Both days are still pending, so row 0 is unposted.
                grid.RefreshGrid(TransactionManager.GetTransactionSummary(_shop.ShopID, _day1, _day2, true));
                Xceed.Grid.DataRow row = grid.DataRows[0];
                Assert.False(Convert.ToBoolean(row.Cells["Posted"].Value));
                DateTime deleted = Convert.ToDateTime(row.Cells["TransactionDate"].Value);

                // The shop and date come from the row's cells, the same way the UI action uses the
                // selected row.
                TransactionManager.Delete(Convert.ToInt32(row.Cells["ShopID"].Value), deleted, true);
                grid.RefreshGrid(TransactionManager.GetTransactionSummary(_shop.ShopID, _day1, _day2, true));
                Assert.Equal(1, grid.DataRows.Count);
                // Either day may sort first, so the remaining row is checked against whichever day
                // was not deleted.
                Assert.Equal(deleted == _day1 ? _day2 : _day1, Convert.ToDateTime(grid.DataRows[0].Cells["TransactionDate"].Value));
            }
        }
    }
}
