/*
 * Renders a RunTimeReport's DataTable as HTML by filling placeholders in resource templates. The
 * header placeholders come from the report and the criteria. The column-title row lists every
 * column except the first two. Each data row after the first becomes a spacer, a grand-total,
 * group-title, group-total or plain value row, depending on whether its Description matches a
 * group in report.NLReport.Groups. Every numeric cell is formatted by FomatNumericValue.
 */
using System;
using Obtaza.PrideLia.SageLink;
using System.Text;
using SageDataObject280;
using System.Data;

namespace Obtaza.PrideLia.COVelmeria.Report
{
    public class HTMLReportBuilder
    {
        public static string GenerateHTMLReport(ReportCriteria criteria, RunTimeReport report)
        {
            string reportHTML = Properties.Resources.HTMLReportTemplate;
            reportHTML = reportHTML.Replace("[$ReportTitle$]", report.NLReport.Description);
            // The stamp joins the current time (dd/MM/yyyy @ HH:mm:ss) and the month and year of
            // the start period of the criteria.
            reportHTML = reportHTML.Replace("[$DateTimeStamp$]", String.Format("{0} / {1}", DateTime.Now.ToString("dd/MM/yyyy @ HH:mm:ss"), SageService.Periods.GetPeriod(criteria.StartPeriod).PeriodStartDate.ToString("MMMM-yyyy")));
            reportHTML = reportHTML.Replace("[$ReportCriteria$]", criteria.CriteriaDescription);
            reportHTML = reportHTML.Replace("[$ShopDescription$]", criteria.DepartmentOrAll);

            StringBuilder columnList = new StringBuilder();
            // The first two columns are skipped here and in every row loop below, so the title
            // cells and value cells stay aligned.
            foreach (DataColumn dc in report.ReportData.Columns)
            {
                if ((dc != report.ReportData.Columns[0]) && (dc != report.ReportData.Columns[1]))
                {
                    columnList.AppendLine(String.Format("<td class=\"RepColumnTitle\">{0}</td>", dc.ColumnName));
                }
            }
            reportHTML = reportHTML.Replace("[$ReportColumnRow$]", Properties.Resources.HTMLReportTemplate_RowColmns.Replace("[$ReportColumnList$]", columnList.ToString()));
            StringBuilder reportBody = new StringBuilder();
            foreach (DataRow row in report.ReportData.Rows)
            {
                // The row at index 0 is never rendered; only rows from index 1 onward produce
                // HTML.
                if (report.ReportData.Rows.IndexOf(row) != 0)
                {
                    string tmp = row["Description"].ToString();
                    // An empty Description marks a blank separator row, rendered as a fixed-height
                    // empty row.
                    if (String.IsNullOrEmpty(tmp))
                    {
                        reportBody.AppendLine("<tr><td style=\"height:10px\"></td></tr>");
                    }
                    else
                    {
                        bool isGroup = false;
                        bool isTotal = false;
                        // "Totals" is removed before the lookup, so "Sales Totals" and "Sales"
                        // both find the group "Sales". A match ending in "Totals" becomes a
                        // group-total row. Otherwise the match is a group heading, unless the
                        // group is a grand total, which sets both flags. Note that Replace removes
                        // "Totals" anywhere in the text, not only at the end.
                        ObjectStore.BusinessObjects.NLReportGroup group = report.NLReport.Groups.GetFromCollection(tmp.Replace("Totals", "").Trim());
                        if (group != null)
                        {
                            isGroup = true;
                            if (tmp.EndsWith("Totals"))
                            {
                                isGroup = false;
                                isTotal = true;
                            }
                            else
                            {
                                isTotal = group.IsGrandTotal;
                            }
                        }
                        string cellList = string.Empty;
                        // Both flags are set only for a matched group whose Description has no
                        // "Totals" suffix and which is marked IsGrandTotal.
                        if (isGroup && isTotal)
                        {
                            StringBuilder tmpColumnList = new StringBuilder();
                            foreach (DataColumn dc in report.ReportData.Columns)
                            {
                                if ((dc != report.ReportData.Columns[0]) && (dc != report.ReportData.Columns[1]))
                                {
                                    tmpColumnList.AppendLine(String.Format("<td class=\"RepChartOfAccValueGrandTotal\">{0}</td>", FomatNumericValue(row[dc.ColumnName])));
                                }
                            }
                            cellList = Properties.Resources.HTMLReportTemplate_GrandTotal;
                            cellList = cellList.Replace("[$GranTotalName$]", group.GroupName);
                            cellList = cellList.Replace("[$GranTotalCellList$]", tmpColumnList.ToString());
                        }
                        else if (isGroup)
                        {
                            StringBuilder tmpColumnList = new StringBuilder();
                            foreach (DataColumn dc in report.ReportData.Columns)
                            {
                                if ((dc != report.ReportData.Columns[0]) && (dc != report.ReportData.Columns[1]))
                                {
                                    tmpColumnList.AppendLine(String.Format("<td class=\"RepColumnTitle\"></td>"));
                                }
                            }
                            cellList = Properties.Resources.HTMLReportTemplate_RowGroupTitle;
                            cellList = cellList.Replace("[$GroupTitle$]", group.GroupName);
                            cellList = cellList.Replace("[$GroupTitleEmptyColumnList$]", tmpColumnList.ToString());
                        }
                        else if (isTotal)
                        {
                            StringBuilder tmpColumnList = new StringBuilder();
                            foreach (DataColumn dc in report.ReportData.Columns)
                            {
                                if ((dc != report.ReportData.Columns[0]) && (dc != report.ReportData.Columns[1]))
                                {
                                    tmpColumnList.AppendLine(String.Format("<td class=\"RepChartOfAccValueTotal\">{0}</td>", FomatNumericValue(row[dc.ColumnName])));
                                }
                            }
                            cellList = Properties.Resources.HTMLReportTemplate_RowGroupTotal;
                            cellList = cellList.Replace("[$GroupTitle$]", group.GroupName);
                            cellList = cellList.Replace("[$GroupTotalCellList$]", tmpColumnList.ToString());
                        }
                        else
                        {
                            StringBuilder tmpColumnList = new StringBuilder();
                            foreach (DataColumn dc in report.ReportData.Columns)
                            {
                                if ((dc != report.ReportData.Columns[0]) && (dc != report.ReportData.Columns[1]))
                                {
                                    tmpColumnList.AppendLine(String.Format("<td class=\"RepChartOfAccValue\">{0}</td>", FomatNumericValue(row[dc.ColumnName])));
                                }
                            }
                            cellList = Properties.Resources.HTMLReportTemplate_RowGroupValue;
                            cellList = cellList.Replace("[$RowGroupValueName$]", tmp);
                            cellList = cellList.Replace("[$RowGroupValueCellList$]", tmpColumnList.ToString());
                        }

                        reportBody.AppendLine(cellList);
                    }
                }
            }
            reportHTML = reportHTML.Replace("[$ReportBody$]", reportBody.ToString());

            return reportHTML;
        }
        /// <summary>
        /// Zero becomes "-", and a negative value is shown as its absolute value in parentheses
        /// with two decimals. For example, -1234.5 gives "(1,234.50)" under an English culture,
        /// since N2 follows the current culture. Values that cannot be converted, such as DBNull,
        /// fall to the catch and also show "-".
        /// </summary>
        private static string FomatNumericValue(object val)
        {
            try
            {
                decimal cVal = Convert.ToDecimal(val);
                if (cVal == 0) return "-";
                if (cVal < 0)
                {
                    return String.Format("({0})", Math.Abs(cVal).ToString("N2"));
                }
                return cVal.ToString("N2");
            }
            catch (Exception)
            {
                return "-";
            }
        }
    }
}
