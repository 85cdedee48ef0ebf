/*
 * Sets up a mostly read-only grid of nominal budget figures. InitializeGrid has to run first: it
 * binds an empty NLBudgetInfos collection and lays out the columns, summary row, sort order and
 * context menu. RefreshGrid then swaps in loaded data. Which descriptive columns appear depends on
 * the caller's flag and on the reporting data source, and the amount columns always come after
 * them.
 */
using System;
using Xceed.Grid;
using System.Windows.Forms;
using Obtaza.PrideLia.COVelmeria.ObjectStore.BusinessObjects;
using Obtaza.PrideLia.UI.Grids;

namespace Obtaza.PrideLia.COVelmeria.Grids
{
    internal class BudgetInfoGrid : XGridBase
    {
        public void InitializeGrid(bool showDepartmentColumn)
        {
            this.InitializeGrid(new NLBudgetInfos(), "NominalCodeName");
            this.SelectionMode = SelectionMode.MultiExtended;

            // Running column position. Each shown column takes the next slot, so the amount
            // columns land after whatever optional columns came before. Without departments
            // CurrentActual sits at 4; with departments and a SourceLedger source it sits at 4 + 2
            // + 4 = 10.
            int index = 0;
            // Period, Year and Code are fixed so they stay in view while the wide amount columns
            // scroll.
            this.ShowColumn("Period", index++, "P", 30).Fixed = true;
            this.ShowColumn("Year", index++, "Y", 40).Fixed = true;
            this.ShowColumn("NominalCode", index++, "Code", 60).Fixed = true;
            this.ShowColumn("NominalCodeName", index++, "Nominal Name", 150);
            
            // The four transaction columns need both this flag and a SourceLedger data source; the
            // flag alone adds only the two department columns.
            if (showDepartmentColumn)
            {
                this.ShowColumn("Department", index++, "Dp.", 30);
                this.ShowColumn("DepartmentName", index++, "Dep. Name", 90);

                //If transaction data source, show the following columns.
                if (ComponentManager.ParameterInfo.ReportingDataSourceID == (int) ReportingDataSources.SourceLedger)
                {
                    this.ShowColumn("TranDate", index++, "Tran Date", 90);
                    this.ShowColumn("TranType", index++, "Tran Type", 50);
                    this.ShowColumn("TranNumber", index++, "Tran No", 50);
                    this.ShowColumn("TranReference", index++, "Tran Ref.", 90);
                }
            }

            this.ShowAmountColumn("CurrentActual", index++, "Current Actual", 110);
            this.ShowAmountColumn("CurrentBudget", index++, "Current Budget", 110);

            this.ShowAmountColumn("PreviousActual", index++, "Previous Actual", 110);
            this.ShowAmountColumn("PreviousBudget", index++, "Previous Budget", 115);

            this.ShowAmountColumn("VarianceYear", index++, "Variance Year", 115);
            this.ShowAmountColumn("VarianceBudget", index++, "Variance Budget", 115);

            this.ShowAmountColumn("Balance", index++, "Balance", 110);

            // The summary row formats six of the seven amount columns; Balance gets no summary
            // cell.
            this.InitializeSummaryRow(String.Empty);

            this.FormatSummaryCell("CurrentActual");
            this.FormatSummaryCell("CurrentBudget");
            this.FormatSummaryCell("PreviousActual");
            this.FormatSummaryCell("PreviousBudget");
            this.FormatSummaryCell("VarianceYear");
            this.FormatSummaryCell("VarianceBudget");
            // NominalCode is summarised with Count in "N0" format, so the summary shows how many
            // rows it covers, for example 12, rather than adding up codes.
            this.FormatSummaryCell("NominalCode", "N0").StatFunction = StatFunction.Count;
            this.GroupSummaryRow = true;

            // Rows sort by Period, then Year, then NominalCode.
            this.SortedColumns.Add("Period", true);
            this.SortedColumns.Add("Year", true);
            this.SortedColumns.Add("NominalCode", true);

            this.InitializeBaseContextMenu();
        }

        public void RefreshGrid( NLBudgetInfos dataSource)
        {
            this.RefreshGrid(dataSource, "NominalCode");
        }

        public void ExportToExcel(String baseFileName)
        {
            base.ExportToExcel(baseFileName, true);
        }
    }
}
