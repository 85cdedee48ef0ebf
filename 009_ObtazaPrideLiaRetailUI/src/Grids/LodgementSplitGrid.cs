/*
 * Lists lodgement splits in a read-only grid with a total of their values. InitializeGrid lays out
 * the columns, optionally in a multi-list mode grouped by restaurant and then date. The two
 * RefreshGrid overloads load either a pending or a posted split list, each with its own ID field
 * name.
 */
using Obtaza.PrideLia.UI.Grids;
using Xceed.Grid;
using Obtaza.PrideLia.Retail.BusinessObjects;
using Obtaza.PrideLia.Resources;
using Xceed.Utils.Collections;

namespace Obtaza.PrideLia.Retail.UI.Grids {
    public class LodgementSplitGrid : XGridBase {

        #region Public Methods
        public void InitializeGrid() { InitializeGrid(false); }

        public void InitializeGrid(bool isMultiDataList) {
            IsReadOnly = true;
            GroupSummaryRow = true;

            // The layout is built from an empty pending list; posted lists loaded later are shown
            // through these same column names.
            InitializeGrid(new RCPendingLodegmentSplits(), "ReceiptReference");
            int x = 0;
            ShowIconColumn("EditIcon", x++);

            // The restaurant and date columns are hidden for a single list and shown in multi-list
            // mode, where the grid groups by them below.
            ShowColumn("ShopFullName", x++, "Restaurant", 150).Visible = isMultiDataList;
            ShowColumn("TransactionDate", x++, "Tran Date", 90).Visible = isMultiDataList;

            ShowColumn("ReceiptReference", x++, "Lodgement Reference", 90);

            ShowAmountColumn("ReceiptValue", x++, "Lodgement Value", 130);

            InitializeSummaryRow("N2");
            FormatSummaryCell("ReceiptValue");
            InitializeInsertionRow(false);
            InitializeBaseContextMenu();

            if (isMultiDataList) {
                GroupBy("ShopFullName", false);
                GroupBy("TransactionDate", true);
            }

        }

        public void RefreshGrid(RCPendingLodegmentSplits dataSource) {
            base.RefreshGrid(dataSource, "PendingLodgementSplitID");
        }

        public void RefreshGrid(RCPostedLodegmentSplits dataSource) {
            base.RefreshGrid(dataSource, "PostedLodgementSplitID");
        }
        #endregion
    }
}
