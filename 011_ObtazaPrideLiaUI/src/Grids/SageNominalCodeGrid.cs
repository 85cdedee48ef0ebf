/*
 * Lists nominal codes loaded from the Sage service and exposes the record behind the current row.
 */
using System.ComponentModel;
using System.Windows.Forms;

using Obtaza.Data.Core;
using Obtaza.SageLink.ObjectStore.NominalLedger;
using Obtaza.PrideLia.SageLink;
using Obtaza.PrideLia.BusinessObjects;
using Obtaza.PrideLia.UI.Forms;

using Adv = Obtaza.Windows.Forms.XGrid;

namespace Obtaza.PrideLia.UI.Grids
{
    public class SageNominalCodeGrid : XGridBase
    {
        #region Public members...
        public NominalCodeRecord CurrentNominal
        {
            get
            {
                // Returns null whenever the current row is not a data row, so callers must check
                // before use.
                if (!IsCurrentRowDataRow())
                {
                    return null;
                }

                return (NominalCodeRecord)CurrentDataRow.SourceObject;
            }
        }

        public void InitializeGrid()
        {
            InitializeGrid(SageService.LoadNominalCodes(), "Name");

            // The position comes from the inherited _index, incremented per column, so Nominal
            // Code comes before Nominal Description.
            ShowColumn("Reference", _index++, "Nominal Code", 150);
            ShowColumn("Name", _index++, "Nominal Description", 250);

            ResizeColums();
        }
        #endregion...
    }
}
