/*
 * Shows the nominal code ranges of one report group item as two editable columns with an insertion
 * row. RefreshGrid repoints the grid at a given item's Ranges collection, or at an empty list when
 * no item is chosen.
 */
using System;
using Xceed.Grid;
using Xceed.Grid.Editors;
using System.Windows.Forms;
using Obtaza.PrideLia.COVelmeria.ObjectStore.BusinessObjects;
using Obtaza.PrideLia.UI.Grids;
using Xceed.Editors;

namespace Obtaza.PrideLia.COVelmeria.Grids
{
    internal class ReportGroupItemRangeGrid : XGridBase
    {
        private ReportTypeEnum _reportType;

        public NLReportGroupItemRange CurrentNLReportGroupItemRange
        {
            get 
            {
                if (!this.IsCurrentRowDataRow()) { return null; }
                return (NLReportGroupItemRange)this.CurrentDataRow.SourceObject;
            }
        }

        public void InitializeGrid(ReportTypeEnum reportType)
        {
            _reportType = reportType;
            
            this.InitializeGrid(new NLReportGroupItemRanges(), String.Empty);

            ((GridElement)this.ShowColumn(NLReportGroupItemRange.FIELD_NominalCodeLow, 0, "Nominal Low", 90)).ReadOnly = false;
            ((GridElement)this.ShowColumn(NLReportGroupItemRange.FIELD_NominalCodeHigh, 1, "Nominal High", 90)).ReadOnly = false;

            this.InitializeInsertionRow();
            this.FixedHeaderRows[1].Height = 30;
        }

        public void RefreshGrid(NLReportGroupItem dataSource)
        {
            // With no item the grid shows an empty collection and hides the insertion row, so no
            // range can be typed without a parent item to hold it.
            if (dataSource == null)
            {
                this.RefreshGrid(new NLReportGroupItemRanges(), NLReportGroupItemRange.FIELD_ReportGroupItemRangeID);
                ((GridElement)this.InsertionRow).Visible = false;
                return;
            }

            // Binding the item's own Ranges list means rows added here become that item's
            // children; the list is loaded from the database on its first read.
            this.RefreshGrid(dataSource.Ranges, NLReportGroupItemRange.FIELD_ReportGroupItemRangeID);
            ((GridElement)this.InsertionRow).Visible = true;
        }
    }
}
