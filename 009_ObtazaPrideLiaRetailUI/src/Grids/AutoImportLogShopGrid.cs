/*
 * Shows per-shop auto-import results in a read-only grid, with the shop, the import time, the
 * sales and cash file names and the response and help messages. InitializeGrid builds the columns
 * and styles the help text. RefreshGrid loads an RCAutoImportLogShops list.
 * CurrentAutoImportLogShop returns the selected entry.
 */
using Xceed.Grid;
using Obtaza.PrideLia.UI.Grids;
using Obtaza.PrideLia.Retail.BusinessObjects;
using Obtaza.PrideLia.Resources;

namespace Obtaza.PrideLia.Retail.UI.Grids {
    public class AutoImportLogShopGrid : XGridBase {
        #region CurrentAutoImportLogShop
        public RCAutoImportLogShop CurrentAutoImportLogShop {
            get {
                // Returns null when the current row is not a data row, so callers must check the
                // result first.
                if (!IsCurrentRowDataRow()) { return null; }
                return (RCAutoImportLogShop)CurrentDataRow.SourceObject;
            }
        }
        #endregion

        #region InitializeGrid
        public void InitializeGrid() {
            IsReadOnly = true;
            GroupSummaryRow = false;
            InitializeGrid(new RCAutoImportLogShops(), "HelpMessage");
            int x = 0;
            ShowIconColumn("Icon", x++);
            ShowColumn("ShopCode", x++, "Shop Code", 50);
            ShowColumn("ShopName", x++, "Shop Name", 180);
            ShowColumn("ImportTime", x++, "Import Time", 90);
            ShowColumn("SalesFileName", x++, "Sales File", 250);
            ShowColumn("CashFileName", x++, "Cash File", 250);
            ShowColumn("ResponseMessage", x++, "Response Message", 150);
            ShowColumn("HelpMessage", x++, "Help Message", 150);
            InitializeBaseContextMenu();
            // Set on the row template after the columns exist, so every data row shows its help
            // text in bold red; the new font keeps the template cell's own font and only adds
            // bold.
            DataRowTemplate.Cells["HelpMessage"].ForeColor = System.Drawing.Color.Red;
            DataRowTemplate.Cells["HelpMessage"].Font = new System.Drawing.Font(DataRowTemplate.Cells["HelpMessage"].Font, System.Drawing.FontStyle.Bold);
        }
        #endregion

        #region RefreshGrid
        public void RefreshGrid(RCAutoImportLogShops dataSource) {
            RefreshGrid(dataSource, "AutoImportLogShopID");
            ResizeRows();
        }
        #endregion
    }
}
