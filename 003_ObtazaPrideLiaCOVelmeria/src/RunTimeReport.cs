/*
 * Post-processes a prepared report table in place when a RunTimeReport is built, filling the cells
 * that depend on other rows or columns. Each row carries its NLReportGroup or NLReportGroupItem in
 * a SourceObject column and holds its values in one column per NLReport column title. Balance
 * sheets get their subtotal group rows recomputed. Other report types first fill the year-to-date
 * column and then the ratio columns, an order that lets a ratio column placed after the
 * year-to-date column use its totals.
 */
using System;
using System.Data;
using System.Linq;
using Obtaza.PrideLia.COVelmeria.ObjectStore.BusinessObjects;

namespace Obtaza.PrideLia.COVelmeria
{
    /// <summary>
    /// This class is a encapsulation of the NLReport and a data table with all the source data needed to display the NLReport
    /// The data table should contain the the NLReport as well as group descriptions and dividors
    /// </summary>
    public class RunTimeReport
    {
        private ReportCriteria _criteria;
        /// <summary>
        /// The caller's table, which the constructor changes in place.
        /// </summary>
        private DataTable _reportData;
        private NLBudgetInfos _sourceData;
        private NLReport _nlReport;

        public DataTable ReportData
        {
            get { return _reportData; }
        }

        public NLBudgetInfos SourceData
        {
            get { return _sourceData; }
        }

        public NLReport NLReport
        {
            get { return _nlReport; }
        }

        public RunTimeReport(DataTable reportData, NLBudgetInfos sourceData, ReportCriteria criteria)
        {
            _reportData = reportData;
            _sourceData = sourceData;
            _nlReport = criteria.NLReport;
            _criteria = criteria;

            if (_nlReport.ReportType == ReportTypeEnum.BalanceSheet)
            {
                RefreshBSSpecialTotals();
            }
            else
            {
                RefershYTDColumn();
                RefershColumnRatios();
            }


        }

        /// <summary>
        /// replaces places holders in the final table with correct calculations
        /// </summary>
        private void RefreshBSSpecialTotals()
        {
            // Per column, it first sums the item rows into five buckets by their parent group's
            // type, then overwrites the matching subtotal group rows; e.g. fixed assets 100,
            // current assets 50 and current liabilities 20 give NetCurrentAssets 30,
            // TotalNetAssets 130 and AssetsTotal 150.
            foreach (NLReportColumn column in _nlReport.Columns)
            {
                decimal currentAssets = 0m;
                decimal fixedAssets = 0m;
                decimal currentLiab = 0m;
                decimal longTermLiab = 0m;
                decimal capReserve = 0m;
                foreach (DataRow row in _reportData.Rows)
                {
                    // The exact type test keeps group rows out of the sums; each item row needs a
                    // value in this column, because Convert.ToDecimal is applied with no DBNull
                    // check.
                    if (row["SourceObject"] != null && row["SourceObject"].GetType() == typeof(NLReportGroupItem))
                    {
                        switch (((NLReportGroupItem)row["SourceObject"]).ParentGroup.GroupType)
                        {
                            case BSReportGroupType.FixedAssets:
                                fixedAssets += Convert.ToDecimal(row[column.Title]);
                                break;
                            case BSReportGroupType.CurrentAssets:
                                currentAssets += Convert.ToDecimal(row[column.Title]);
                                break;
                            case BSReportGroupType.CurrentLiabilities:
                                currentLiab += Convert.ToDecimal(row[column.Title]);
                                break;
                            case BSReportGroupType.LongTermLiabilities:
                                longTermLiab += Convert.ToDecimal(row[column.Title]);
                                break;
                            case BSReportGroupType.CapitalAndReserve:
                                capReserve += Convert.ToDecimal(row[column.Title]);
                                break;

                            default:
                                break;
                        }
                    }
                }



                foreach (DataRow row in _reportData.Rows)
                {
                    if (row["SourceObject"] != null && row["SourceObject"].GetType() == typeof(NLReportGroup))
                    {
                        NLReportGroup group = (NLReportGroup)row["SourceObject"];
                        if (group.GroupType == BSReportGroupType.NetCurrentAssets)
                        {
                            row[column.Title] = currentAssets - currentLiab;
                        }
                        else if (group.GroupType == BSReportGroupType.TotalNetAssets)
                        {
                            row[column.Title] = fixedAssets + (currentAssets - currentLiab);
                        }
                        else if (group.GroupType == BSReportGroupType.AssetsTotal)
                        {
                            row[column.Title] = fixedAssets + currentAssets;
                        }
                        else if (group.GroupType == BSReportGroupType.LiablitiesTotal)
                        {
                            // The liabilities total adds capital and reserve to both liability
                            // groups.
                            row[column.Title] = currentLiab + longTermLiab + capReserve;
                        }
                    }
                }
            }
        }

        //replaces the special YTD field with the totals from the previous periods
        private void RefershYTDColumn()
        {
            // Only the first YearToDateCalc column is filled; without one the method does nothing.
            NLReportColumn ytdColumn = null;
            

            foreach (NLReportColumn column in _nlReport.Columns)
            {
                if (column.PeriodType == PeriodTypeEnumX.YearToDateCalc)
                {
                    ytdColumn = column;
                    break;
                }
            }

            if (ytdColumn == null)
            {
                return;
            }

            foreach (DataRow row in _reportData.Rows)
            {
                //only run this on row that is a source field
                if (row["SourceObject"] != null)
                {
                    decimal? total = null;
                    foreach (NLReportColumn column in _nlReport.Columns)
                    {
                        // Empty cells are skipped, and only Month and Quarter columns are summed,
                        // so the YTD column never feeds its own total; e.g. 10, empty and 5 give
                        // 15.
                        if (row[column.Title].GetType() != typeof(DBNull))
                        {
                            if (column.PeriodType == PeriodTypeEnumX.Month || column.PeriodType == PeriodTypeEnumX.Quarter)
                            {

                                total = (total ?? 0m) + Convert.ToDecimal(row[column.Title]);
                            }
                        }
                    }

                    // When no period cell held a value, the YTD cell is left as it was rather than
                    // set to 0.
                    if (total != null)
                    {
                        row[ytdColumn.Title] = total;
                    }
                }
            }

        }

        //find ratio columns and replaces with calculations
        private void RefershColumnRatios()
        {
            NLReportColumn ratioReferenceColumn = null;

            // Each ratio column uses the nearest non-ratio column before it as its reference. A
            // ratio column with no such column before it is left untouched, and consecutive ratio
            // columns share one reference.
            foreach (NLReportColumn column in _nlReport.Columns)
            { 
                if (column.PeriodType == PeriodTypeEnumX.CostOverSalesRatio)
                {
                    if (ratioReferenceColumn != null)
                    {
                        RefreshRatioColumnValue(ratioReferenceColumn, column);
                    }
                }
                else
                {
                    ratioReferenceColumn = column;
                }
            }


        }

        /// <summary>
        /// Writes each row's reference value as a percentage of total sales, rounded to 2 places
        /// with Math.Round's default to-even midpoint rule; e.g. 250 against sales of 1000 gives
        /// 25.00. Rows with an empty reference cell, and every row when total sales is 0, keep
        /// their previous ratio cell.
        /// </summary>
        private void RefreshRatioColumnValue(NLReportColumn ratioReferenceColumn, NLReportColumn ratioColumn)
        {
            decimal totalSales = CalculateTotalSalesValue(ratioReferenceColumn);

            foreach (DataRow row in _reportData.Rows)
            {
                //only run this on row that is a source field
                if (row["SourceObject"] != null)
                {
                    decimal value = 0m;

                    if (row[ratioReferenceColumn.Title].GetType() != typeof(DBNull))
                    {
                        value = Convert.ToDecimal(row[ratioReferenceColumn.Title]);
                        if (totalSales != decimal.Zero)
                        {
                            row[ratioColumn.Title] = Math.Round(((value / totalSales) * 100), 2);
                        }
                    }
                }
            }



        }

        /// <summary>
        /// The first group whose first item is RevenueAssets is taken as the sales group, and its
        /// RevenueAssets item rows are summed for this column. With no such group the result is 0,
        /// which leaves the ratios unfilled.
        /// </summary>
        private decimal CalculateTotalSalesValue(NLReportColumn column)
        {
            //find the sales group
            NLReportGroup salesGroup = null;
            foreach (NLReportGroup group in NLReport.Groups)
            {
                if (group.Items.Count > 0)
                {
                    if (group.Items.First.ItemType == ReportItemType.RevenueAssets)
                    {
                        salesGroup = group;
                        break;
                    }
                }
            }

            if (salesGroup == null) { return 0m; }

            decimal result = 0m;
            foreach (DataRow row in _reportData.Rows)
            {
                //only run this on row that is a source field
                if (row["SourceObject"] != null && row["SourceObject"].GetType() == typeof(NLReportGroupItem))
                {
                    NLReportGroupItem item = (NLReportGroupItem)row["SourceObject"];
                    if (item.ReportGroupID == salesGroup.ReportGroupID && item.ItemType == ReportItemType.RevenueAssets)
                    {
                        result += (Convert.ToDecimal(row[column.Title]));
                    }
                }
            }

            return result;
        }
    }
}
