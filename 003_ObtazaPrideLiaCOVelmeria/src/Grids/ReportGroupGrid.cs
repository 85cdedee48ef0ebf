/*
 * Sets up the editable grid of a report's groups. InitializeGrid lays out the columns once for a
 * given report type, RefreshGrid binds a group collection, SetReadOnly turns editing and the
 * insertion row on or off, and CurrentNLReportGroup reads back the selected group. The Group Type
 * column and its combo-box editor are added only for balance sheets.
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
    /// The groups of a report; the group type is shown for balance sheets only.
    /// </summary>
    internal class ReportGroupGrid : XGridBase
    {
        public NLReportGroup CurrentNLReportGroup
        {
            get
            {
                // Null comes back whenever the current row is not a data row, so callers must
                // check before using the group.
                if (!this.IsCurrentRowDataRow()) { return null; }
                return (NLReportGroup)this.CurrentDataRow.SourceObject;
            }
        }

        public void InitializeGrid(ReportTypeEnum reportType)
        {
            this.InitializeGrid(new NLReportGroups(), "GroupName");

            // Each ShowColumn takes the next position, so Sort lands at position 4 for a balance
            // sheet and at 3 otherwise.
            int index = 0;
            ((GridElement)this.ShowColumn("GroupName", index++, "Group Name", 160)).ReadOnly = false;
            if (reportType == ReportTypeEnum.BalanceSheet)
            {
                ((GridElement)this.ShowColumn(NLReportGroup.FIELD_GroupType, index++, "Group Type", 120)).ReadOnly = false;
                // The combo box edits the Group Type cell through its SelectedItem property.
                this.Columns[NLReportGroup.FIELD_GroupType].CellEditorManager = new CellEditorManager(new ReportGroupTypeComboBox(), "SelectedItem", true, true);
            }
            ((GridElement)this.ShowColumn("AddSubTotal", index++, "Sub Total", 60)).ReadOnly = false;
            ((GridElement)this.ShowColumn("IsGrandTotal", index++, "Grand Total", 70)).ReadOnly = false;
            ((GridElement)this.ShowColumn(NLReportGroup.FIELD_SortIndex, index++, "Sort", 40)).ReadOnly = false;

            this.InitializeInsertionRow();
            // The sort list is cleared first so that SortIndex ends up as the only sort key.
            this.SortedColumns.Clear();
            this.SortedColumns.Add(NLReportGroup.FIELD_SortIndex, true);
        }

        public void RefreshGrid(NLReportGroups dataSource)
        {
            this.RefreshGrid(dataSource, NLReportGroup.FIELD_ReportGroupID);
        }

        public void SetReadOnly(bool readOnly)
        {
            ((GridElement)this.InsertionRow).Visible = !readOnly;
            foreach (Column column in this.Columns)
            {
                // Hidden columns are skipped, so only the displayed columns change.
                if (column.Visible) { ((GridElement)column).ReadOnly = readOnly; }
            }
        }
    }
}
