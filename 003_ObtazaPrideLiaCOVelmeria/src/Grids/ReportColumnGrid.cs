/*
 * Edits the column definitions of a report in a grid. InitializeGrid binds an empty
 * NLReportColumns collection, makes all six columns editable, attaches combo-box editors and adds
 * an insertion row. RefershGrid then loads the real rows keyed by column ID, and SetReadOnly later
 * turns editing and the insertion row off or on together.
 */
using System;
using System.Windows.Forms;
using Xceed.Grid;
using Xceed.Grid.Editors;
using Obtaza.PrideLia.COVelmeria.ObjectStore.BusinessObjects;
using Obtaza.PrideLia.UI.Grids;
using Obtaza.PrideLia.COVelmeria.Controls;

namespace Obtaza.PrideLia.COVelmeria.Grids
{
    internal class ReportColumnGrid : XGridBase
    {
        public NLReportColumn CurrentNLReportColumn
        {
            get 
            {
                // Returns null when the current row is not a data row, for example the insertion
                // row, so callers must check before casting or editing.
                if (!this.IsCurrentRowDataRow()) { return null; }
                return (NLReportColumn)this.CurrentDataRow.SourceObject;
            }
        }

        public void InitializeGrid()
        {
            this.InitializeGrid(new NLReportColumns(), "Title");

            int index = 0;
            ((GridElement)this.ShowColumn(NLReportColumn.FIELD_Title, index++, "Title", 250)).ReadOnly = false;
            ((GridElement)this.ShowColumn(NLReportColumn.FIELD_PeriodNo, index++, "Period No", 90)).ReadOnly = false;
            ((GridElement)this.ShowColumn(NLReportColumn.FIELD_PeriodType, index++, "Period Type", 135)).ReadOnly = false;
            ((GridElement)this.ShowColumn(NLReportColumn.FIELD_ValueType, index++, "Value Type", 110)).ReadOnly = false;
            ((GridElement)this.ShowColumn(NLReportColumn.FIELD_ValueYearType, index++, "Year", 110)).ReadOnly = false;
            ((GridElement)this.ShowColumn(NLReportColumn.FIELD_SortIndex, index++, "Sort", 40)).ReadOnly = false;


            // The three enumeration columns are edited through combo boxes, and each box's
            // SelectedItem becomes the cell value.
            this.Columns[NLReportColumn.FIELD_PeriodType].CellEditorManager = new CellEditorManager(new PeriodTypeComboBox(), "SelectedItem", true, true);
            this.Columns[NLReportColumn.FIELD_ValueType].CellEditorManager = new CellEditorManager(new ValueTypeComboBox(), "SelectedItem", true, true);
            this.Columns[NLReportColumn.FIELD_ValueYearType].CellEditorManager = new CellEditorManager(new ValueYearTypeComboBox(), "SelectedItem", true, true);

            this.InitializeInsertionRow();
            // Clearing first leaves SortIndex as the only sort key, so rows follow the order the
            // user typed into the Sort column.
            this.SortedColumns.Clear();
            this.SortedColumns.Add(NLReportColumn.FIELD_SortIndex, true);
        }

        public void RefershGrid(NLReportColumns dataSource)
        {
            this.RefreshGrid(dataSource, NLReportColumn.FIELD_ReportColumnID);
        }

        /// <summary>
        /// Hiding the insertion row and locking every editable column go together, so read-only
        /// mode blocks both adding rows and changing existing ones; passing false restores both.
        /// </summary>
        public void SetReadOnly(bool readOnly)
        {
            ((GridElement)this.InsertionRow).Visible = !readOnly;
            ((GridElement)this.Columns[NLReportColumn.FIELD_Title]).ReadOnly = readOnly;
            ((GridElement)this.Columns[NLReportColumn.FIELD_PeriodNo]).ReadOnly = readOnly;
            ((GridElement)this.Columns[NLReportColumn.FIELD_PeriodType]).ReadOnly = readOnly;
            ((GridElement)this.Columns[NLReportColumn.FIELD_ValueType]).ReadOnly = readOnly;
            ((GridElement)this.Columns[NLReportColumn.FIELD_ValueYearType]).ReadOnly = readOnly;
            ((GridElement)this.Columns[NLReportColumn.FIELD_SortIndex]).ReadOnly = readOnly;
        }
    }
}
