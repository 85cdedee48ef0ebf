/*
 * Shows the errors from an import run in a read-only grid with line number, message and
 * extra-details columns.
 */
using System.Windows.Forms;
using Obtaza.SageLink.ObjectStore.NominalLedger;
using Obtaza.PrideLia.BusinessObjects;
using Obtaza.PrideLia.UI.Forms;

using Adv = Obtaza.Windows.Forms.XGrid;

namespace Obtaza.PrideLia.UI.Grids
{
    public class ImportErrorGrid : XGridBase
    {
        #region Public members...
        public void InitializeGrid()
        {
            IsReadOnly = true;

            // Binds an empty ProcessErrors collection so the columns exist before any data
            // arrives.
            InitializeGrid(new ProcessErrors(), "Message");

            ShowColumn("LineNumber", 1, "Line No.", 90);
            ShowColumn("Message", 2, "Error Message", 180);
            ShowColumn("ErrorMessage", 3, "Additional details", 180);

            InitializeBaseContextMenu();
        }

        public void RefreshGrid(ProcessErrors dataSource)
        {
            RefreshGrid(dataSource, "LineNumber");

            // Rows are resized after each refresh so that long messages fit the new data.
            ResizeRows();
        }
        #endregion...
    }
}
