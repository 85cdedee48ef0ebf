/*
 * Builds enquiry tables of sales and receipt (lodgement) amounts per shop over a date range.
 * CreateDataTable lays out fixed shop and date columns, then one link-bound column per transaction
 * type link. Sales links are grouped as product, non-product and other, each followed by subtotal
 * columns, then receipt links come with a lodgement total, and a till difference is added when
 * both kinds are shown. Select narrows the requested range to the range TransactionManager holds
 * and adds one row per shop, or one per shop per day when detailed. AddResultRow fills each row by
 * querying pending and posted amounts for every link and summing them.
 */
using System;
using System.Text;
using System.Data;
using System.Globalization;
using Obtaza.PrideLia.Retail.BusinessObjects;
using Obtaza.PrideLia.BusinessObjects;

namespace Obtaza.PrideLia.Retail
{
    #region TransactionEnquriyManager
    public class TransactionEnquriyManager
    {
        #region Fields
        /// <summary>
        /// These values are both the column names and the headers of the generated table.
        /// </summary>
        public const string FIELD_Restaurant = "Restaurant";
        public const string FIELD_DateFrom = "Date From";
        public const string FIELD_DateTo = "Date To";
        public const string FIELD_TotalPNetSales = "Total Product Net Sales";
        public const string FIELD_TotalPTaxSales = "Total Product Tax Sales";
        public const string FIELD_TotalNPNetSales = "Total Non-Product Net Sales";
        public const string FIELD_TotalNPTaxSales = "Total Non-Product Tax Sales";
        public const string FIELD_TotalNetSales = "Total Net Sales";
        public const string FIELD_TotalTaxSales = "Total Tax Sales";
        public const string FIELD_TotalGrossSales = "Total Gross Sales";
        public const string FIELD_TotalLodgements = "Total Lodgements";
        public const string FIELD_TillDifference = "Till Difference";
        #endregion

        /// <summary>
        /// Static, so it is shared by all callers; each Select replaces it with a freshly built
        /// table.
        /// </summary>
        private static DataTable _theTable;
        public static RCTransactionTypeLink GetTranTypeLink(DataColumn c)
        {
            // The exact type is compared, so plain DataColumns, and any subclass of
            // TransactionEnquriyDataColumn, yield null.
            if (c.GetType() == typeof(TransactionEnquriyDataColumn))
            {
                return ((TransactionEnquriyDataColumn)c).Link;
            }

            return null;
        }

        public static DataColumn GetColumn(DataTable tbl, RCTransactionTypeLink tranTypeLink)
        {
            // Linear scan by TransactionTypeLinkID. It returns null when the link has no column,
            // for example a receipt link in a Sales-only table.
            foreach (DataColumn c in tbl.Columns)
            {
                if (c.GetType() == typeof(TransactionEnquriyDataColumn) &&
                    ((TransactionEnquriyDataColumn)c).Link.TransactionTypeLinkID == tranTypeLink.TransactionTypeLinkID)
                {
                    return c;
                }
            }
            return null;
        }

        public static DataTable CreateDataTable()
        {
            return CreateDataTable(TransactionTypeEnum.None);
        }

        /// <summary>
        /// None gives both sections plus the till difference, Sales drops the receipt section, and
        /// Receipt drops the sales section. Column order follows
        /// ComponentManager.RCTransactionTypeLinks inside each group.
        /// </summary>
        public static DataTable CreateDataTable(TransactionTypeEnum type)
        {
            DataTable dataTable = new DataTable();
            dataTable.Columns.Add(new DataColumn("ShopID", typeof(Int32)));
            dataTable.Columns.Add(new DataColumn(FIELD_Restaurant, typeof(String)));
            dataTable.Columns.Add(new DataColumn(FIELD_DateFrom, typeof(DateTime)));
            dataTable.Columns.Add(new DataColumn(FIELD_DateTo, typeof(DateTime)));
            #region Receipt
            // The sales columns are built unless the type is Receipt.
            if (type != TransactionTypeEnum.Receipt)
            {
                foreach (RCTransactionTypeLink link in ComponentManager.RCTransactionTypeLinks)
                {
                    // Link descriptions become column names, so two links with the same
                    // Description make Columns.Add throw. A sales link with none of the three
                    // flags gets no column, but AddResultRow still adds its amounts to the overall
                    // totals.
                    if (link.TransactionType == TransactionTypeEnum.Sales && link.IsProductSales)
                        dataTable.Columns.Add(new TransactionEnquriyDataColumn(link));
                }
                dataTable.Columns.Add(new DataColumn(FIELD_TotalPNetSales, typeof(Double)));
                dataTable.Columns.Add(new DataColumn(FIELD_TotalPTaxSales, typeof(Double)));
                
                foreach (RCTransactionTypeLink link in ComponentManager.RCTransactionTypeLinks)
                {
                    if (link.TransactionType == TransactionTypeEnum.Sales && link.IsNonProductSales)
                        dataTable.Columns.Add(new TransactionEnquriyDataColumn(link));
                }
                dataTable.Columns.Add(new DataColumn(FIELD_TotalNPNetSales, typeof(Double)));
                dataTable.Columns.Add(new DataColumn(FIELD_TotalNPTaxSales, typeof(Double)));
                
                foreach (RCTransactionTypeLink link in ComponentManager.RCTransactionTypeLinks)
                {
                    if (link.TransactionType == TransactionTypeEnum.Sales && link.IsOtherSale)
                        dataTable.Columns.Add(new TransactionEnquriyDataColumn(link));
                }
                dataTable.Columns.Add(new DataColumn(FIELD_TotalNetSales, typeof(Double)));
                dataTable.Columns.Add(new DataColumn(FIELD_TotalTaxSales, typeof(Double)));
                dataTable.Columns.Add(new DataColumn(FIELD_TotalGrossSales, typeof(Double)));
            }
            #endregion

            #region Sales
            if (type != TransactionTypeEnum.Sales)
            {
                foreach (RCTransactionTypeLink link in ComponentManager.RCTransactionTypeLinks)
                {
                    if (link.TransactionType == TransactionTypeEnum.Receipt)
                        dataTable.Columns.Add(new TransactionEnquriyDataColumn(link));
                }
                // The literal equals the value of FIELD_TotalLodgements, and AddResultRow writes
                // to it under the same literal.
                dataTable.Columns.Add(new DataColumn("Total Lodgements", typeof(Double)));
            }
            #endregion

            // The till difference needs both sales and lodgements, so it exists only for None.
            if (type == TransactionTypeEnum.None)
                dataTable.Columns.Add(new DataColumn(FIELD_TillDifference, typeof(Double)));

            return dataTable;
        }

        /// <summary>
        /// A shopID of 0 selects every shop. Example: a request for days 1 to 31 when the held
        /// range is days 5 to 20 gives detailed rows for days 5 to 20 only.
        /// </summary>
        public static DataTable Select(Int32 shopID, DateTime dateFrom, DateTime dateTo, TransactionTypeEnum type, bool isDetailed)
        {
            DateTime shopDateFrom;
            DateTime shopDateTo;
            // Fills the earliest and latest dates held; each bound is then narrowed to the
            // requested range.
            TransactionManager.GatTransactionRange(out shopDateFrom, out shopDateTo);
            if (shopDateFrom < dateFrom)
                shopDateFrom = dateFrom;
            if (dateTo < shopDateTo)
                shopDateTo = dateTo;
            _theTable = CreateDataTable(type);
            foreach (SysShop shop in Obtaza.PrideLia.ComponentManager.Shops)
            {
                if (shopID == 0 || shopID == shop.ShopID)
                {
                    if (isDetailed)
                    {
                        // Each detailed row covers a single day, with From and To equal. If the
                        // narrowed range is empty, the shop gets no rows.
                        for (DateTime workDate = shopDateFrom; workDate <= shopDateTo; workDate = workDate.AddDays(1))
                        {
                            AddResultRow(_theTable, shop, workDate, workDate, type);
                        }
                    }
                    else
                    {
                        // Summary rows use the requested range as given, not the narrowed one,
                        // both in the query and in the displayed dates.
                        AddResultRow(_theTable, shop, dateFrom, dateTo, type);
                    }
                }
            }
            return _theTable;
        }
        /// <summary>
        /// Runs two queries per link for the net or receipt value, plus two more for the tax of
        /// each sales link, so cost grows with links times rows.
        /// </summary>
        private static void AddResultRow(DataTable selectTable, SysShop shop, DateTime dateFrom, DateTime dateTo, TransactionTypeEnum type)
        {
            DataRow dataRow = selectTable.NewRow();
            dataRow["ShopID"] = shop.ShopID;
            dataRow[FIELD_Restaurant] = shop.ToString();
            dataRow[FIELD_DateFrom] = dateFrom;
            dataRow[FIELD_DateTo] = dateTo;
            Double totalNetValue = 0;
            Double totalTaxValue = 0;
            Double totalLodgement = 0;
            Double totalPNetValue = 0;
            Double totalPTaxValue = 0;
            Double totalNPNetValue = 0;
            Double totalNPTaxValue = 0;
            foreach (RCTransactionTypeLink link in ComponentManager.RCTransactionTypeLinks)
            {
                // Receipt links sum ReceiptValue; all other links sum SalesNetValue.
                String netFieldName = "SalesNetValue";
                if (link.TransactionType == TransactionTypeEnum.Receipt)
                {
                    netFieldName = "ReceiptValue";
                }
                Double valueFromPending = GetAmountFromPending(link, dateFrom, dateTo, shop.ShopID, netFieldName);
                Double valueFromPosted = GetAmountFromPosted(link, dateFrom, dateTo, shop.ShopID, netFieldName);

                DataColumn dataColumnIn = GetColumn(selectTable, link);
                // When the table has no column for the link, the amount is not written but still
                // counts toward the totals below.
                if (dataColumnIn != null)
                {
                    dataRow[selectTable.Columns.IndexOf(dataColumnIn)] = valueFromPending + valueFromPosted;
                }

                // Any link that is not Sales is treated as a receipt and counts toward lodgements.
                if (link.TransactionType == TransactionTypeEnum.Sales)
                {
                    #region Sales
                    Double netValue = valueFromPending + valueFromPosted;
                    String taxField = "SalesTaxValue";
                    Double taxValue = GetAmountFromPending(link, dateFrom, dateTo, shop.ShopID, taxField) + 
                                      GetAmountFromPosted(link, dateFrom, dateTo, shop.ShopID, taxField);
                    totalNetValue += netValue;
                    totalTaxValue += taxValue;
                    // Example: product net 100 and tax 20, plus an other-sale net 10 and tax 2,
                    // give TotalPNetSales 100, TotalNetSales 110 and TotalGrossSales 132.
                    if (link.IsProductSales)
                    {
                        totalPNetValue += netValue;
                        totalPTaxValue += taxValue;
                    }
                    else if (link.IsNonProductSales)
                    {
                        totalNPNetValue += netValue;
                        totalNPTaxValue += taxValue;
                    }
                    #endregion
                }
                else
                {
                    #region Receipt
                    totalLodgement += valueFromPending + valueFromPosted;
                    #endregion
                }
            }

            #region Receipt
            // Writes only the columns CreateDataTable added for this type; writing to an absent
            // column would make the DataRow indexer throw.
            if (type != TransactionTypeEnum.Receipt)
            {
                dataRow[FIELD_TotalPNetSales] = totalPNetValue;
                dataRow[FIELD_TotalPTaxSales] = totalPTaxValue;
                dataRow[FIELD_TotalNPNetSales] = totalNPNetValue;
                dataRow[FIELD_TotalNPTaxSales] = totalNPTaxValue;
                dataRow[FIELD_TotalNetSales] = totalNetValue;
                dataRow[FIELD_TotalTaxSales] = totalTaxValue;
                dataRow[FIELD_TotalGrossSales] = totalNetValue + totalTaxValue;
            }
            #endregion

            #region Sales
            if (type != TransactionTypeEnum.Sales)
            {
                dataRow["Total Lodgements"] = totalLodgement;
            }
            #endregion

            #region Till Difference
            if (type == TransactionTypeEnum.None)
            {
                // Lodgements minus gross sales: 130 lodged against 110 net plus 22 tax gives -2.
                dataRow[FIELD_TillDifference] = totalLodgement - (totalNetValue + totalTaxValue);
            }
            #endregion

            selectTable.Rows.Add(dataRow);
        }
        /// <summary>
        /// Pending rows are matched by TransactionTypeLinkID. The date range is inclusive through
        /// between, and the #MM/dd/yyyy# form is the Access/Jet date literal syntax.
        /// </summary>
        private static Double GetAmountFromPending(RCTransactionTypeLink tranTypeLink, DateTime tranDate, DateTime tranDate2, Int32 shopID, String amountColumnName)
        {
            StringBuilder strSQL = new StringBuilder();
            strSQL.AppendLine(String.Format("select    sum({0})", amountColumnName));
            strSQL.AppendLine(String.Format("from      {0}", "[RCPendingTransaction]"));
            strSQL.AppendLine(String.Format("where     {0} = {1} ", "TransactionTypeLinkID", tranTypeLink.TransactionTypeLinkID));
            // Invariant culture keeps the month-first, slash-separated format whatever the machine
            // culture is.
            strSQL.AppendLine(String.Format("and       {0} between #{1}# and #{2}#", "TransactionDate", tranDate.ToString("MM/dd/yyyy", CultureInfo.InvariantCulture), tranDate2.ToString("MM/dd/yyyy", CultureInfo.InvariantCulture)));
            strSQL.AppendLine(String.Format("and       {0} = {1}", "ShopID", shopID));
            return Obtaza.PrideLia.ComponentManager.ExecuteScalarAsDouble(Obtaza.PrideLia.ComponentManager.PrepareSPCommand(strSQL.ToString()));
        }
        private static Double GetAmountFromPosted(RCTransactionTypeLink tranTypeLink, DateTime tranDate, DateTime tranDate2, Int32 shopID, String amountColumnName)
        {
            StringBuilder strSQL = new StringBuilder();
            strSQL.AppendLine(String.Format("select    sum({0})", amountColumnName));
            strSQL.AppendLine(String.Format("from      {0}", "[RCPostedTransaction]"));
            // Posted rows are matched by TransactionTypeID together with IntegrationCode instead
            // of the link ID; the code is quoted after its quotes are escaped.
            strSQL.AppendLine(String.Format("where     {0} = {2} and {1} = '{3}'", "TransactionTypeID", "IntegrationCode", tranTypeLink.TransactionTypeID, EscapeSqlText(tranTypeLink.IntegrationCode)));
            strSQL.AppendLine(String.Format("and       {0} between #{1}# and #{2}#", "TransactionDate", tranDate.ToString("MM/dd/yyyy", CultureInfo.InvariantCulture), tranDate2.ToString("MM/dd/yyyy", CultureInfo.InvariantCulture)));
            strSQL.AppendLine(String.Format("and       {0} = {1}", "ShopID", shopID));
            return Obtaza.PrideLia.ComponentManager.ExecuteScalarAsDouble(Obtaza.PrideLia.ComponentManager.PrepareSPCommand(strSQL.ToString()));
        }
        private static String EscapeSqlText(Object value)
        {
            // Doubles each single quote so the text stays inside the SQL literal: O'Neil becomes
            // O''Neil.
            return Convert.ToString(value).Replace("'", "''");
        }
    }
    #endregion

    #region TransactionEnquriyDataColumn
    /// <summary>
    /// A Double column named after the link's Description that carries the link itself, so
    /// GetColumn and GetTranTypeLink can map between columns and links.
    /// </summary>
    public class TransactionEnquriyDataColumn : DataColumn
    {
        #region Properties
        private RCTransactionTypeLink _link;

        public RCTransactionTypeLink Link
        {
            get { return _link; }
        }
        #endregion

        #region Constructor
        public TransactionEnquriyDataColumn(RCTransactionTypeLink link)
            : base(link.Description, typeof(Double))
        {
            _link = link;
        }
        #endregion
    }
    #endregion
}
