/*
 * Sets up the grid for the items of one report group. InitializeGrid lays out the columns and
 * gives the Type column a combo box built with the report type. RefreshGrid binds the selected
 * group's items, or an empty list when no group is selected. SetReadOnly locks every column except
 * the nominal range. The _readOnly field carries the last SetReadOnly setting into later
 * RefreshGrid calls, so the insertion row stays in step whichever of the two runs first.
 */
using System;
using Xceed.Grid;
using Xceed.Grid.Editors;
using Obtaza.PrideLia.COVelmeria.ObjectStore.BusinessObjects;
using Obtaza.PrideLia.UI.Grids;
using Obtaza.PrideLia.COVelmeria.Controls;

namespace Obtaza.PrideLia.COVelmeria.Grids
{
    /// <summary>
    /// The items of one report group with their nominal code range.
    /// </summary>
    internal class ReportGroupItemGrid : XGridBase
    {
        /// <summary>
        /// False until SetReadOnly is called, so a grid that is never set read-only shows its
        /// insertion row after each refresh with a group.
        /// </summary>
        private bool _readOnly;

        public NLReportGroupItem CurrentNLReportGroupItem
        {
            get
            {
                if (!this.IsCurrentRowDataRow()) { return null; }
                return (NLReportGroupItem)this.CurrentDataRow.SourceObject;
            }
        }

        public void InitializeGrid(ReportTypeEnum reportType)
        {
            this.InitializeGrid(new NLReportGroupItems(), "ItemName");

            int index = 0;
            ((GridElement)this.ShowColumn("ItemName", index++, "Item Name", 160)).ReadOnly = false;
            ((GridElement)this.ShowColumn(NLReportGroupItem.FIELD_ItemType, index++, "Type", 80)).ReadOnly = false;
            ((GridElement)this.ShowColumn(NLReportGroupItem.FIELD_NominalCodeLow, index++, "Nominal Low", 80)).ReadOnly = false;
            ((GridElement)this.ShowColumn(NLReportGroupItem.FIELD_NominalCodeHigh, index++, "Nominal High", 80)).ReadOnly = false;
            ((GridElement)this.ShowColumn(NLReportGroupItem.FIELD_SortIndex, index++, "Sort", 40)).ReadOnly = false;

            // The item-type editor is built with the report type passed to InitializeGrid and
            // edits the cell through its SelectedItem property.
            this.Columns[NLReportGroupItem.FIELD_ItemType].CellEditorManager = new CellEditorManager(new ReportItemTypeComboBox(reportType), "SelectedItem", true, true);

            this.InitializeInsertionRow();
            this.SortedColumns.Clear();
            this.SortedColumns.Add(NLReportGroupItem.FIELD_SortIndex, true);
        }

        public void RefreshGrid(NLReportGroup dataSource)
        {
            // With no group selected, an empty collection is bound and the insertion row is hidden
            // even in edit mode, so items cannot be added without a parent group.
            if (dataSource == null)
            {
                this.RefreshGrid(new NLReportGroupItems(), NLReportGroupItem.FIELD_ReportGroupItemID);
                ((GridElement)this.InsertionRow).Visible = false;
                return;
            }

            // The insertion row comes back only when the grid is not read-only.
            this.RefreshGrid(dataSource.Items, NLReportGroupItem.FIELD_ReportGroupItemID);
            ((GridElement)this.InsertionRow).Visible = !_readOnly;
        }

        /// <summary>
        /// The nominal codes stay editable: a read-only (standard) report allows nominal edits only.
        /// </summary>
        public void SetReadOnly(bool readOnly)
        {
            // This flag is stored so that a later RefreshGrid with a group keeps the insertion row
            // hidden. The Nominal Low and High columns are left as InitializeGrid set them.
            _readOnly = readOnly;
            ((GridElement)this.InsertionRow).Visible = !readOnly;
            ((GridElement)this.Columns["ItemName"]).ReadOnly = readOnly;
            ((GridElement)this.Columns[NLReportGroupItem.FIELD_ItemType]).ReadOnly = readOnly;
            ((GridElement)this.Columns[NLReportGroupItem.FIELD_SortIndex]).ReadOnly = readOnly;
        }
    }
}
