/*
 * Shows auto-import shop-day log messages in a read-only grid: InitializeGrid builds an icon
 * column and a 500-wide message column, and RefreshGrid loads an RCAutoImportLogShopDays list and
 * then resizes the rows.
 */
using Xceed.Grid;
using Obtaza.PrideLia.UI.Grids;
using Obtaza.PrideLia.Retail.BusinessObjects;
using Obtaza.PrideLia.Resources;

namespace Obtaza.PrideLia.Retail.UI.Grids {
    public class AutoImportLogShopDayGrid : XGridBase {
        #region InitializeGrid
        public void InitializeGrid() {
            IsReadOnly = true;
            GroupSummaryRow = false;
            InitializeGrid(new RCAutoImportLogShopDays(), "ResponseMessage");
            int x = 0;
            ShowIconColumn("Icon", x++);
            ShowColumn("ResponseMessage", x++, "Error Message", 500);
            InitializeBaseContextMenu();
        }
        #endregion

        #region RefreshGrid
        public void RefreshGrid(RCAutoImportLogShopDays dataSource) {
            RefreshGrid(dataSource, "AutoImportLogShopDayID");
            ResizeRows();
        }
        #endregion
    }
}
