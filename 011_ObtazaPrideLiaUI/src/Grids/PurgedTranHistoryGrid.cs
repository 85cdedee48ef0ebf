/*
 * Lists purged transactions in a grid grouped by module, with amount columns and group summary
 * rows.
 */
using System.Windows.Forms;

using Obtaza.PrideLia.BusinessObjects;
using Obtaza.PrideLia.UI.Forms;

using Adv = Obtaza.Windows.Forms.XGrid;

namespace Obtaza.PrideLia.UI.Grids
{
    public class PurgedTranHistoryGrid : XGridBase
    {
        public void InitializeGrid()
        {
            // Each ShowColumn call takes the next value of i, so the column order is the order of
            // these calls, starting at 0.
            int i = 0;

            InitializeGrid(new SysPurgedTranHistorys(), "TransactionReference");

            ShowColumn("ModuleName", i++, "Module", 90);
            ShowColumn("TransactionDate", i++, "Tran. Date", 90);
            ShowColumn("TransactionReference", i++, "Reference", 90);
            ShowColumn("SecondReference", i++, "Second Reference", 90);
            ShowAmountColumn("NetAmount", i++, "Net", 90);
            ShowAmountColumn("TaxAmount", i++, "Tax", 90);
            ShowAmountColumn("ReceiptAmount", i++, "Receipts", 90);
            ShowColumn("RecordTimeStamp", i++, "Purged on", 90);
            ShowColumn("LoginName", i++, "Purged By", 90);

            // The group-by area is hidden, yet rows are still grouped by ModuleName below with a
            // summary row per group.
            GroupByRowVisible = false;
            GroupSummaryRow = true;

            InitializeBaseContextMenu();

            // Grouping is applied after the columns and context menu are set up.
            GroupBy("ModuleName");
        }

        public void RefreshGrid(SysPurgedTranHistorys dataSource)
        {
            RefreshGrid(dataSource, "PurgedTranHistoryID");
        }
    }
}
