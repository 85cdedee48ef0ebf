/*
 * Binds a built report table to the grid. The description column is shown first, captioned with
 * the report's name, followed by one amount column for each report column in collection order.
 */
using System;
using System.Data;
using Obtaza.PrideLia.UI.Grids;
using Obtaza.PrideLia.COVelmeria.ObjectStore.BusinessObjects;

namespace Obtaza.PrideLia.COVelmeria.Grids
{
    /// <summary>
    /// Shows a built report: the description and one amount column per report column.
    /// </summary>
    internal class RunTimeReportGrid : XGridBase
    {
        public void InitializeGrid(DataTable reportData, ReportCriteria criteria)
        {
            this.InitializeGrid(reportData, ReportService.FIELD_Description);
            this.ShowColumn(ReportService.FIELD_Description, 0, criteria.NLReport.Name, 250);

            int index = 1;
            foreach (NLReportColumn column in criteria.NLReport.Columns)
            {
                // Each amount column is shown by the column's Title, and its caption puts the
                // title above the period description.
                this.ShowAmountColumn(column.Title, index++, string.Format("{0}{1}{2}", column.Title, Environment.NewLine, column.GetHeaderDescription()), 110);
            }
            // Captions have at least two lines, and three when the header description holds its
            // own line break.
            this.FixedHeaderRows[1].Height = 45;
        }
    }
}
