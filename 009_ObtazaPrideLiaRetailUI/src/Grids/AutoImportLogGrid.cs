/*
 * Shows auto-import run log entries in a read-only grid: InitializeGrid sets up six columns and
 * the context menu, RefreshGrid loads an RCAutoImportLogs list and resizes the rows, and
 * CurrentAutoImportLog returns the selected entry.
 */
using Xceed.Grid;
using Obtaza.PrideLia.UI.Grids;
using Obtaza.PrideLia.Retail.BusinessObjects;
using Obtaza.PrideLia.Resources;

namespace Obtaza.PrideLia.Retail.UI.Grids {
    public class AutoImportLogGrid : XGridBase {
        #region CurrentAutoImportLog
        public RCAutoImportLog CurrentAutoImportLog {
            get {
                // Returns null when the current row is not a data row, so callers must check the
                // result before using it.
                if (!IsCurrentRowDataRow()) { return null; }
                return (RCAutoImportLog)CurrentDataRow.SourceObject;
            }
        }
        #endregion

        #region InitializeGrid
        public void InitializeGrid() {
            IsReadOnly = true;
            GroupSummaryRow = false;
            InitializeGrid(new RCAutoImportLogs(), "ResponseMessage");
            // x counts up, so each column takes the next display position, from 0 to 5.
            int x = 0;
            ShowIconColumn("Icon", x++);
            ShowColumn("AutoImportID", x++, "RunID", 55);
            ShowColumn("Status", x++, "Response", 80);
            ShowColumn("RunDate", x++, "Run Date", 80);
            ShowColumn("ImportTime", x++, "Import Time", 90);
            ShowColumn("ResponseMessage", x++, "Response Message", 90);
            InitializeBaseContextMenu();
        }
        #endregion

        #region RefreshGrid
        public void RefreshGrid(RCAutoImportLogs dataSource) {
            RefreshGrid(dataSource, "AutoImportID");
            ResizeRows();
        }
        #endregion
    }
}
