/*
 * Lists validator exceptions by category, item name and nominal code in four editable columns.
 * InitializeGrid groups them by the field the caller names, and RefershGrid loads rows keyed by
 * NominalCode.
 */
using Xceed.Grid;
using Xceed.Grid.Editors;
using System.Windows.Forms;
using Obtaza.PrideLia.COVelmeria.ObjectStore.BusinessObjects;
using Obtaza.PrideLia.UI.Grids;
using Xceed.Editors;
namespace Obtaza.PrideLia.COVelmeria.Grids
{
    internal class ReportValidatorServiceExceptionGrid : XGridBase
    {
        public void InitializeGrid(string groupBy)
        {
            this.InitializeGrid(new ReportValidatorServiceExceptions(), "NominalDescr");

            int index = 0;
            ((GridElement)this.ShowColumn("Category", index++, "Category", 170)).ReadOnly = false;
            ((GridElement)this.ShowColumn("CategoryItem", index++, "Item Name", 250)).ReadOnly = false;
            ((GridElement)this.ShowColumn("NominalCode", index++, "Nominal Code", 90)).ReadOnly = false;
            ((GridElement)this.ShowColumn("NominalDescr", index++, "Nominal Description", 250)).ReadOnly = false;


            this.InitializeBaseContextMenu();

            // Grouping is applied only after the columns have been shown and the context menu
            // built.
            this.GroupBy(groupBy);
        }

        public void RefershGrid(ReportValidatorServiceExceptions dataSource)
        {
            this.RefreshGrid(dataSource, "NominalCode");
        }
    }
}
