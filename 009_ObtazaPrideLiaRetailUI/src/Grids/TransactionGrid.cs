/*
 * Shows transaction detail rows in a read-only grid grouped by restaurant and then date, with
 * totals for sales gross, tax, receipts and balance. The first column draws an icon for each row
 * through TransactionIconViewer. The cell's transaction ID goes into the viewer's TransactionID
 * property, which asks TransactionManager about splits and record locks and picks an image.
 */
using System;
using System.Data;
using System.Windows.Forms;
using System.Drawing;
using Xceed.Grid;
using Xceed.Grid.Viewers;
using Obtaza.PrideLia.UI.Grids;
using Obtaza.PrideLia.Resources;
using Obtaza.PrideLia.Retail.BusinessObjects;

namespace Obtaza.PrideLia.Retail.UI.Grids {
    public class TransactionGrid : XGridBase {
        #region Public methods
        public void InitializeGrid() {
            IsReadOnly = true;
            GroupSummaryRow = true;
            // The empty table from TransactionManager supplies the column names that ShowColumn
            // and FormatSummaryCell refer to below.
            InitializeGrid(TransactionManager.GetTransactionDetailsEmptyTable(), "Description");

            int x = 0;
            ShowColumn("TransactionID", x++, "", 23);
            ShowColumn("Shop", x++, "Restaurant", 150);
            ShowColumn("TransactionDate", x++, "Date", 90);
            ShowColumn("Description", x++, "Transaction Type", 180);
            ShowColumn("SageNominalCode", x++, "Nominal", 70);
            ShowColumn("SageDepartment", x++, "Dep.", 40);
            ShowColumn("SalesGrossValue", x++, "Sales Gross Value", 100).FormatSpecifier = "N2";
            ShowColumn("SalesTaxValue", x++, "Sales Tax Value", 100).FormatSpecifier = "N2";
            ShowColumn("BankAccountNumber", x++, "Bank", 60);
            ShowColumn("ReceiptValue", x++, "Receipt Value", 100).FormatSpecifier = "N2";
            ShowColumn("TotalValue", x++, "Balance", 100).FormatSpecifier = "N2";

            InitializeSummaryRow("N2");
            FormatSummaryCell("SalesGrossValue");
            FormatSummaryCell("SalesTaxValue");
            FormatSummaryCell("ReceiptValue");
            FormatSummaryCell("TotalValue");

            // Each TransactionID cell value is passed to the viewer's TransactionID property, so
            // every value set triggers its own TransactionHasSplits call.
            Columns["TransactionID"].CellViewerManager = new CellViewerManager(new TransactionIconViewer(), "TransactionID");

            GroupBy("Shop");
            GroupBy("TransactionDate", true);
            InitializeBaseContextMenu();
        }

        public void RefreshGrid(DataTable dataSource) {
            base.RefreshGrid(dataSource, "TransactionID");
        }

        #endregion
    }

    #region TransactionIconViewer
    public class TransactionIconViewer : PictureBox {
        #region TransactionID
        /// <summary>
        /// Setting the ID refreshes the image at once; this setter is the only path to RefreshIcon.
        /// </summary>
        long _transactionID;
        public long TransactionID {
            get { return _transactionID; }
            set {
                _transactionID = value;
                RefreshIcon();
            }
        }
        #endregion

        #region Constructor
        public TransactionIconViewer() {
            this.SizeMode = PictureBoxSizeMode.Zoom;
        }
        #endregion

        #region RefreshIcon
        private void RefreshIcon() {
            // Any exception, such as a failed lookup, is swallowed, and the previous image stays.
            try {

                bool isRecordLocked = false;
                // Splits and a lock together give SplitsEdit, splits alone give Splits, a lock
                // alone gives Edit, and neither gives a blank icon.
                bool hasSplits = TransactionManager.TransactionHasSplits(_transactionID, out isRecordLocked);

                if (hasSplits) {
                    if (isRecordLocked) { this.Image = Icons.SplitsEdit.ToBitmap(); } else { this.Image = Icons.Splits.ToBitmap(); }
                } else {
                    if (isRecordLocked) { this.Image = Icons.Edit.ToBitmap(); } else { this.Image = Icons.BlankIcon.ToBitmap(); }
                }


            }
            catch (Exception) {
            }
        }
        #endregion
    }
    #endregion
}
