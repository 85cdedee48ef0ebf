/*
 * Reads, totals, moves and deletes shop till transactions kept in a pending table and a posted
 * table, each with a matching split table, by building SQL text and running it over OleDb. Most
 * readers build a query string, wrap it in a command on DataServer.ActiveConnection through
 * PrepareCommand, and fill a new DataTable from it. In the builders that check it, a shopID of 0
 * drops the shop filter. The detail and summary readers treat a toDate of DateTime.MinValue as
 * having no upper bound. Post copies one date's pending rows into the posted tables and then calls
 * Delete to clear them, inside one DataServer transaction. RefreshPeningMapping rewrites the Sage
 * codes on pending rows from shop and type-link settings, and the class itself holds only
 * column-name constants.
 */
namespace Obtaza.PrideLia.Retail
{
    using System;
    using System.Data;
    using System.Data.OleDb;
    using System.Globalization;
    using System.Text;
    using Obtaza.PrideLia;
    using Obtaza.PrideLia.Retail.BusinessObjects;
    using SageL50Shell.Core;
    using static SageL50Shell.Core.Component;

    /// <summary>
    /// Reads, summarises, posts and deletes the shop till transactions held in the
    /// pending and posted transaction tables.
    /// </summary>
    public class TransactionManager
    {
        #region Fields
        /// <summary>
        /// Column aliases produced by BuildQuery and BuildQueryPosted, so code reading the detail
        /// tables can refer to these names instead of repeating the literals.
        /// </summary>
        public const string FIELD_SalesGrossValue = "SalesGrossValue";
        public const string FIELD_ReceiptValue = "ReceiptValue";
        public const string FIELD_TotalValue = "TotalValue";
        /// <summary>
        /// Aliases used by GetTransactionStatusSnapShot for the per-shop, per-day row count and for
        /// the literal false/true flag that tells whether a row came from the pending or the posted
        /// table.
        /// </summary>
        public const string FIELD_TranSnapShot_TranCount = "TranCount";
        public const string FIELD_TranSnapShot_Posted = "Posted";
        #endregion

        #region GetTransactionDetailsEmptyTable

        /// <summary>
        /// Reuses the pending detail query with shop ID -1, an open date range and
        /// TransactionTypeEnum.None, so the result has the full detail column layout but holds no
        /// rows as long as no shop has ID -1.
        /// </summary>
        public static DataTable GetTransactionDetailsEmptyTable()
        {
            return GetPendingTransactionDetails(-1, DateTime.MinValue, DateTime.MinValue, TransactionTypeEnum.None); //use shopid=-1 for empty table
        }
        #endregion

        #region GetPendingTransactionDetails

        public static DataTable GetPendingTransactionDetails(int shopID, DateTime fromDate, DateTime toDate, TransactionTypeEnum tranType)
        {
            // A toDate of DateTime.MinValue means no upper bound. It is replaced by
            // DateTime.MaxValue, the latest representable date, before the query is built.
            if (toDate == DateTime.MinValue) toDate = DateTime.MaxValue;

            // PrepareCommand binds the text to DataServer.ActiveConnection. If that connection is
            // closed, Fill opens it and closes it again itself.
            OleDbDataAdapter dataAdapter = new OleDbDataAdapter(PrepareCommand(BuildQuery(shopID, fromDate, toDate, tranType)));
            DataTable table = new DataTable();
            dataAdapter.Fill(table);

            return table;
        }
        #endregion

        #region GetPostedTransactionDetails

        /// <summary>
        /// Same shape as the pending detail reader, but against RCPostedTransaction. Those rows
        /// carry their own TransactionTypeID and description, so no type-link join is needed, and
        /// BuildQueryPosted leaves out rows whose net sales and receipt are both zero.
        /// </summary>
        public static DataTable GetPostedTransactionDetails(int shopID, DateTime fromDate, DateTime toDate, TransactionTypeEnum tranType)
        {
            if (toDate == DateTime.MinValue) toDate = DateTime.MaxValue;

            OleDbDataAdapter dataAdapter = new OleDbDataAdapter(PrepareCommand(BuildQueryPosted(shopID, fromDate, toDate, tranType)));
            DataTable table = new DataTable();
            dataAdapter.Fill(table);

            return table;
        }
        #endregion

        #region GetTransactionSummaryEmptyTable

        public static DataTable GetTransactionSummaryEmptyTable()
        {
            // Summary counterpart of the empty detail table: shop -1 and an open date range give
            // the summary column layout, and the true argument keeps the query pending-only.
            return GetTransactionSummary(-1, DateTime.MinValue, DateTime.MinValue, true); //use shopid=-1 for empty table
        }
        #endregion

        #region GetTransactionSummary

        /// <summary>
        /// Returns one row per shop per day with summed sales, tax, gross, receipts and till
        /// difference. With pendingOnly false the posted totals are appended with UNION, and the
        /// Posted column (FALSE or TRUE) keeps a pending row and a posted row for the same shop-day
        /// apart.
        /// </summary>
        public static DataTable GetTransactionSummary(int shopID, DateTime fromDate, DateTime toDate, bool pendingOnly)
        {
            if (toDate == DateTime.MinValue) toDate = DateTime.MaxValue;

            // pendingOnly doubles as the ORDER BY switch. A UNION may carry only one ORDER BY, at
            // its end, so the pending half is built without it whenever the posted half, which
            // always ends in ORDER BY, is appended.
            string sqlPending = BuildTransactionSummaryQuery(shopID, fromDate, toDate, pendingOnly);
            // The two SELECTs are joined by a Union keyword on its own line. Plain UNION drops
            // exact duplicate rows, which cannot arise across the halves because their Posted
            // values differ.
            if (pendingOnly == false)
                sqlPending = String.Format(
                                "{0}{1}Union{1}{2}",
                                sqlPending,
                                Environment.NewLine,
                                BuildTransactionSummaryQueryPosted(shopID, fromDate, toDate));

            // The combined statement runs as a single command, and the result columns take their
            // names from the pending half's aliases.
            OleDbDataAdapter dataAdapter = new OleDbDataAdapter(PrepareCommand(sqlPending));
            DataTable table = new DataTable();
            dataAdapter.Fill(table);

            return table;
        }
        #endregion

        #region GetPostedTransactionSummary

        public static DataTable GetPostedTransactionSummary(int shopID, DateTime fromDate, DateTime toDate)
        {
            if (toDate == DateTime.MinValue) toDate = DateTime.MaxValue;

            // Posted totals only; this text ends in ORDER BY shop code with the newest date first.
            OleDbDataAdapter dataAdapter = new OleDbDataAdapter(PrepareCommand(BuildTransactionSummaryQueryPosted(shopID, fromDate, toDate)));
            DataTable table = new DataTable();
            dataAdapter.Fill(table);

            return table;
        }
        #endregion

        #region GetTransactionStatusSnapShot

        /// <summary>
        /// Counts transactions per shop and day in both tables for the inclusive date range and
        /// tags each count with Posted false or true. The combined result is ordered by shop, then
        /// date, so a shop-day present in both tables gives two adjacent rows.
        /// </summary>
        public static DataTable GetTransactionStatusSnapShot(DateTime dateFrom, DateTime dateTo)
        {
            // Template placeholders: {0} is the shop column, {1} the date column, {2} the Posted
            // literal, {3} the table, and {4} and {5} the alias names. The range markers therefore
            // come out as @TransactionDate1 and @TransactionDate2.
            string sqlPending = "select {0}, {1}, count({0}) as [{4}], {2} as {5} from {3} where {1} between @{1}1 and @{1}2 group by {0}, {1}";

            StringBuilder sql = new StringBuilder();
            sql.AppendLine(String.Format(sqlPending, "ShopID", "TransactionDate", "false", "[RCPendingTransaction]", FIELD_TranSnapShot_TranCount, FIELD_TranSnapShot_Posted));
            sql.AppendLine("union");
            sql.AppendLine(String.Format(sqlPending, "ShopID", "TransactionDate", "true", "[RCPostedTransaction]", FIELD_TranSnapShot_TranCount, FIELD_TranSnapShot_Posted));
            sql.AppendLine("order by ShopID, TransactionDate");

            OleDbCommand command = Obtaza.PrideLia.ComponentManager.PrepareSPCommand(sql.ToString());

            // Unlike the other readers, this one passes its range as OleDb parameters rather than
            // as date literals. The OleDb provider binds parameters by position, so from must be
            // added before to.
            command.Parameters.Add(new OleDbParameter(String.Format("{0}1", "TransactionDate"), dateFrom));
            command.Parameters.Add(new OleDbParameter(String.Format("{0}2", "TransactionDate"), dateTo));

            OleDbDataAdapter dataAdapter = new OleDbDataAdapter(command);

            DataTable table = new DataTable();
            dataAdapter.Fill(table);

            return table;
        }

        #endregion

        #region RefreshPeningMapping

        /// <summary>
        /// Rewrites the Sage mapping columns on every pending row from the current configuration,
        /// using four UPDATE statements between DataServer.BeginTransaction and Commit. Any
        /// exception rolls back and is rethrown.
        /// </summary>
        public static void RefreshPeningMapping()
        {
            try
            {
                DataServer.BeginTransaction();

                StringBuilder sql = new StringBuilder();
                // Step 1: copy each shop's SageDepartment onto that shop's pending rows.
                sql.AppendLine("UPDATE SysShop INNER JOIN RCPendingTransaction ON SysShop.ShopID = RCPendingTransaction.ShopID SET RCPendingTransaction.SageDepartment = [SysShop].[SageDepartment]");
                Obtaza.PrideLia.ComponentManager.PrepareSPCommand(sql.ToString()).ExecuteNonQuery();

                sql = new StringBuilder();
                // Step 2: set nominal code, nominal description, tax code and bank account from
                // the transaction type link, as defaults for every pending row that has a matching
                // link.
                sql.AppendLine("UPDATE \tRCTransactionTypeLink INNER JOIN RCPendingTransaction ON RCTransactionTypeLink.TransactionTypeLinkID = RCPendingTransaction.TransactionTypeLinkID ");
                sql.AppendLine("SET\t    RCPendingTransaction.SageNominalCode = [RCTransactionTypeLink].[SageNominalCode],");
                sql.AppendLine("\t    RCPendingTransaction.SageNominalDescr = [RCTransactionTypeLink].[SageNominalDescr],");
                sql.AppendLine("\t    RCPendingTransaction.SageTaxCode = [RCTransactionTypeLink].[SageTaxCode],");
                sql.AppendLine("\t    RCPendingTransaction.SageBankAccountNumber = [RCTransactionTypeLink].[BankAccountNumber]");
                Obtaza.PrideLia.ComponentManager.PrepareSPCommand(sql.ToString()).ExecuteNonQuery();

                sql = new StringBuilder();
                // Step 3: where the shop has its own entry for that type link with a non-blank
                // nominal code, that code and its description replace the step 2 defaults. This
                // must run after step 2, or the defaults would overwrite it. A blank or null shop
                // code fails the <> '' test and keeps the default.
                sql.AppendLine("UPDATE (RCTransactionTypeLink INNER JOIN RCPendingTransaction ON RCTransactionTypeLink.TransactionTypeLinkID = RCPendingTransaction.TransactionTypeLinkID) ");
                sql.AppendLine("\t                            INNER JOIN RCTransactionTypeLinkShop ON (RCTransactionTypeLinkShop.ShopID = RCPendingTransaction.ShopID) ");
                sql.AppendLine("\t\t                            AND (RCTransactionTypeLink.TransactionTypeLinkID = RCTransactionTypeLinkShop.TransactionTypeLinkID) ");
                sql.AppendLine("SET \tRCPendingTransaction.SageNominalCode = [RCTransactionTypeLinkShop].[SageNominalCode], ");
                sql.AppendLine("\t    RCPendingTransaction.SageNominalDescr = [RCTransactionTypeLinkShop].[SageNominalDescr]");
                sql.AppendLine("WHERE   (((RCTransactionTypeLinkShop.SageNominalCode)<>''));");
                Obtaza.PrideLia.ComponentManager.PrepareSPCommand(sql.ToString()).ExecuteNonQuery();

                sql = new StringBuilder();
                // Step 4: the same override for the bank account alone, tested separately so a
                // shop can override the nominal code, the bank account, or both. The tax code is
                // never taken from the shop-level link.
                sql.AppendLine("UPDATE (RCTransactionTypeLink INNER JOIN RCPendingTransaction ON RCTransactionTypeLink.TransactionTypeLinkID = RCPendingTransaction.TransactionTypeLinkID) ");
                sql.AppendLine("\t                            INNER JOIN RCTransactionTypeLinkShop ON (RCTransactionTypeLinkShop.ShopID = RCPendingTransaction.ShopID) ");
                sql.AppendLine("\t\t                            AND (RCTransactionTypeLink.TransactionTypeLinkID = RCTransactionTypeLinkShop.TransactionTypeLinkID) ");
                sql.AppendLine("SET \tRCPendingTransaction.SageBankAccountNumber = [RCTransactionTypeLinkShop].[BankAccountNumber]");
                sql.AppendLine("WHERE \t(([RCTransactionTypeLinkShop].[BankAccountNumber]<>''))");
                Obtaza.PrideLia.ComponentManager.PrepareSPCommand(sql.ToString()).ExecuteNonQuery();

                // Commit happens only after all four updates have run in order.
                DataServer.Commit();
            }
            catch (Exception)
            {
                // Undo whatever updates already ran, then rethrow with a bare throw, which keeps
                // the original stack trace.
                DataServer.Rollback();
                throw;
            }
        }
        #endregion

        #region TransactionHasSplits

        /// <summary>
        /// Looks the ID up in the pending table first and only then in the posted table, so if both
        /// tables hold the same ID the pending row answers. Returns whether that row has any splits
        /// and reports its IsValueModified flag. An ID found in neither table gives false for both.
        /// </summary>
        public static bool TransactionHasSplits(long transactionID, out bool isValueModified)
        {
            RCPendingTransaction t1 = RCPendingTransactions.Fetch(transactionID);
            if (t1 != null)
            {
                isValueModified = t1.IsValueModified;
                return t1.Splits.Count > 0;
            }

            RCPostedTransaction t2 = RCPostedTransactions.Fetch(transactionID);
            if (t2 != null)
            {
                isValueModified = t2.IsValueModified;
                return t2.Splits.Count > 0;
            }

            isValueModified = false;
            return false;
        }
        #endregion TransactionHasSplits

        #region DataAlreadyImported

        /// <summary>
        /// Reports whether any pending or posted row exists for this shop on this exact date.
        /// Pending is counted first, and the posted count is skipped if pending already has rows.
        /// Both commands run on the supplied connection rather than DataServer.ActiveConnection.
        /// The shop filter is always applied here, so 0 matches only rows whose ShopID is 0.
        /// </summary>
        public static bool DataAlreadyImported(int shopID, DateTime date, OleDbConnection connection)
        {
            // check pending
            if (Obtaza.PrideLia.ComponentManager.ExecuteScalarAsInt(new OleDbCommand(BuildDataAlreadyImportedQuery("[RCPendingTransaction]", shopID, date), connection) { CommandType = CommandType.Text, CommandTimeout = 600 }) > 0)
                return true;

            // check posted
            if (Obtaza.PrideLia.ComponentManager.ExecuteScalarAsInt(new OleDbCommand(BuildDataAlreadyImportedQuery("[RCPostedTransaction]", shopID, date), connection)) > 0)
                return true;

            return false;
        }
        #endregion DataAlreadyImported

        #region GatTransactionRange

        /// <summary>
        /// Finds the earliest and latest transaction dates across both tables for all shops (shopID
        /// 0), falling back to today where a table gives no date.
        /// </summary>
        public static void GatTransactionRange(out DateTime from, out DateTime to)
        {
            // get from pending
            DataTable tblPendingDates = GetMinMaxPendingDates(0);

            DateTime _fromPending = DateTime.MinValue;
            DateTime _toPending = DateTime.MinValue;

            // An aggregate without GROUP BY returns one row even on an empty table, with DBNull in
            // both columns, so the null checks do the real work here, not the row count.
            if (tblPendingDates.Rows.Count > 0)
            {
                if (Convert.IsDBNull(tblPendingDates.Rows[0][0]) == false) _fromPending = Convert.ToDateTime(tblPendingDates.Rows[0][0]);
                if (Convert.IsDBNull(tblPendingDates.Rows[0][1]) == false) _toPending = Convert.ToDateTime(tblPendingDates.Rows[0][1]);
            }
            // With no pending rows, both pending ends become today, which pulls the final range
            // out so that it includes today.
            if (_fromPending == DateTime.MinValue) _fromPending = DateTime.Today;
            if (_toPending == DateTime.MinValue) _toPending = DateTime.Today;


            // get from posted
            DataTable tblPostedDates = GetMinMaxPostedDates(0);

            // Only the posted start falls back to today. A missing posted end stays MinValue, so
            // the comparison below picks the pending end.
            DateTime _fromPosted = DateTime.MinValue;
            DateTime _toPosted = DateTime.MinValue;

            if (tblPostedDates.Rows.Count > 0)
            {
                if (Convert.IsDBNull(tblPostedDates.Rows[0][0]) == false) _fromPosted = Convert.ToDateTime(tblPostedDates.Rows[0][0]);
                if (Convert.IsDBNull(tblPostedDates.Rows[0][1]) == false) _toPosted = Convert.ToDateTime(tblPostedDates.Rows[0][1]);
            }
            if (_fromPosted == DateTime.MinValue) _fromPosted = DateTime.Today;

            // compare ...
            if (_fromPending < _fromPosted) from = _fromPending; else from = _fromPosted;
            // Takes the earlier of the two starts and the later of the two ends. Example: pending
            // spans ten days ago to yesterday and posted is empty. The posted start becomes today,
            // so from is ten days ago; the posted end stays MinValue, so to is yesterday.
            if (_toPosted > _toPending) to = _toPosted; else to = _toPending;

            if (from == DateTime.MinValue) from = DateTime.Today;
            if (to == DateTime.MinValue) to = DateTime.Today;
        }
        #endregion GatTransactionRange

        #region BuildTransactionSummaryQuery

        /// <summary>
        /// Pending half of the daily summary: groups pending rows by date and shop, derives gross
        /// as net plus tax, and TillDifference as receipts minus gross. Example: net 100, tax 20
        /// and receipts 115 give gross 120 and TillDifference -(120 - 115) = -5.
        /// </summary>
        private static string BuildTransactionSummaryQuery(int shopID, DateTime fromDate, DateTime toDate, bool addOrderBy)
        {
            StringBuilder query = new StringBuilder();
            // TransactionID here is not a row key but a per-shop-per-day value built from ShopID
            // and the date formatted ddmmyyyy. Shop is shown as the bracketed code followed by the
            // name.
            query.AppendLine("select\t(b.ShopID + Format(TransactionDate,'ddmmyyyy')) as TransactionID, FALSE as Posted, TransactionDate, b.ShopID, '[' + b.ShopCode + '] ' + b.ShopName as Shop,  ");
            query.AppendLine("\tsum(SalesNetValue) as SalesNetValue, sum(SalesTaxValue) as SalesTaxValue, sum(SalesNetValue)+sum(SalesTaxValue) as SalesGrossValue, ");
            query.AppendLine("\tsum(ReceiptValue) as ReceiptValue, -(( sum(SalesNetValue)+sum(SalesTaxValue)) - sum(ReceiptValue)) as TillDifference, b.ShopCode");
            query.AppendLine("from\tRCPendingTransaction a, SysShop b");
            query.AppendLine("where\ta.ShopID = b.ShopID");
            // The #...# date literal is read month-first, so the invariant MM/dd/yyyy format keeps
            // day and month in place whatever the machine culture. BETWEEN includes both ends.
            query.AppendLine(String.Format("and\tTransactionDate between #{0}# and #{1}#", fromDate.ToString("MM/dd/yyyy", CultureInfo.InvariantCulture), toDate.ToString("MM/dd/yyyy", CultureInfo.InvariantCulture)));

            if (shopID != 0)
            {
                // A shopID of 0 leaves this line out and summarises every shop.
                query.AppendLine(String.Format("and     b.ShopID = {0}", shopID.ToString()));
            }

            query.AppendLine("group by TransactionDate, b.ShopID, b.ShopCode, b.ShopName");

            // Skipped when the posted half is appended, because only the last SELECT of a UNION
            // may carry ORDER BY.
            if (addOrderBy)
            {
                query.AppendLine("order by b.ShopCode, TransactionDate desc");
            }

            return query.ToString();
        }

        /// <summary>
        /// Posted half of the summary, identical to the pending half apart from the table and the
        /// TRUE Posted flag. It always ends with ORDER BY, which in GetTransactionSummary orders
        /// the whole union by shop code with the newest date first.
        /// </summary>
        private static string BuildTransactionSummaryQueryPosted(int shopID, DateTime fromDate, DateTime toDate)
        {
            StringBuilder query = new StringBuilder();
            query.AppendLine("select\t(b.ShopID + Format(TransactionDate,'ddmmyyyy')) as TransactionID, TRUE as Posted, TransactionDate, b.ShopID, '[' + b.ShopCode + '] ' + b.ShopName as Shop,  ");
            query.AppendLine("\tsum(SalesNetValue) as SalesNetValue, sum(SalesTaxValue) as SalesTaxValue, sum(SalesNetValue)+sum(SalesTaxValue) as SalesGrossValue, ");
            query.AppendLine("\tsum(ReceiptValue) as ReceiptValue, -(( sum(SalesNetValue)+sum(SalesTaxValue)) - sum(ReceiptValue)) as TillDifference, b.ShopCode");
            query.AppendLine("from\tRCPostedTransaction a, SysShop b");
            query.AppendLine("where\ta.ShopID = b.ShopID");
            query.AppendLine(String.Format("and\tTransactionDate between #{0}# and #{1}#", fromDate.ToString("MM/dd/yyyy", CultureInfo.InvariantCulture), toDate.ToString("MM/dd/yyyy", CultureInfo.InvariantCulture)));

            if (shopID != 0)
            {
                query.AppendLine(String.Format("and     b.ShopID = {0}", shopID.ToString()));
            }

            query.AppendLine("group by TransactionDate, b.ShopID, b.ShopCode, b.ShopName");
            query.AppendLine("order by b.ShopCode, TransactionDate desc");

            return query.ToString();
        }
        #endregion

        #region BuildQuery

        /// <summary>
        /// Pending detail rows, one per pending transaction, with the type taken from the joined
        /// type link. The iif columns split a row's value by type: type 1 fills SalesGrossValue and
        /// puts its negative in TotalValue, and type 3 fills ReceiptValue and TotalValue. Other
        /// types show zero in both, with TotalValue still set to ReceiptValue. Example: type 1 with
        /// net 50 and tax 10 gives 60, 0, -60; type 3 with receipt 60 gives 0, 60, 60.
        /// </summary>
        private static string BuildQuery(int shopID, DateTime fromDate, DateTime toDate, TransactionTypeEnum tranType)
        {
            StringBuilder query = new StringBuilder();
            query.Append("select\ta.PendingTransactionID as TransactionID, ('[' + c.ShopCode + '] ' + c.ShopName) as Shop, a.TransactionDate, b.Description, ");
            query.Append("iif(b.TransactionTypeID=1,(a.SalesNetValue + a.SalesTaxValue), 0) as SalesGrossValue,");
            query.Append("iif(b.TransactionTypeID=3, a.ReceiptValue, 0) as ReceiptValue,");
            query.Append("iif(b.TransactionTypeID=1,-(a.SalesNetValue + a.SalesTaxValue), a.ReceiptValue) as TotalValue,");
            query.Append("a.SalesTaxValue, a.SageNominalCode, a.SageDepartment, a.SageBankAccountNumber as BankAccountNumber, a.IsValueModified, a.ShopID");
            query.AppendLine();
            query.AppendLine("from\tRCPendingTransaction a, RCTransactionTypeLink b, SysShop c");
            query.AppendLine("where   a.TransactionTypeLinkID = b.TransactionTypeLinkID");
            query.AppendLine("and     a.ShopID = c.ShopID");
            query.AppendLine(String.Format("and\tTransactionDate between #{0}# and #{1}#", fromDate.ToString("MM/dd/yyyy", CultureInfo.InvariantCulture), toDate.ToString("MM/dd/yyyy", CultureInfo.InvariantCulture)));

            // None turns the type filter off; any other value is compared with TransactionTypeID
            // by its integer value.
            if (tranType != TransactionTypeEnum.None)
            {
                query.AppendLine(String.Format("and     b.TransactionTypeID = {0}", Convert.ToInt32(tranType).ToString()));
            }
            if (shopID != 0)
            {
                query.AppendLine(String.Format("and     a.ShopID = {0}", shopID.ToString()));
            }

            // Orders by shop code, then newest date first, then type and description.
            query.AppendLine("order by c.ShopCode, a.TransactionDate desc, b.TransactionTypeID, b.Description");
            return query.ToString();
        }

        /// <summary>
        /// Posted detail rows read TransactionTypeID and the description straight from
        /// RCPostedTransaction, where Post stored them at posting time. No type-link join is made,
        /// so later changes to a link do not alter posted rows.
        /// </summary>
        private static string BuildQueryPosted(int shopID, DateTime fromDate, DateTime toDate, TransactionTypeEnum tranType)
        {
            StringBuilder query = new StringBuilder();
            query.Append("select\ta.PostedTransactionID as TransactionID, ('[' + c.ShopCode + '] ' + c.ShopName) as Shop, a.TransactionDate, a.IntegartionDescription as Description, ");
            query.Append("iif(a.TransactionTypeID=1,(a.SalesNetValue + a.SalesTaxValue), 0) as SalesGrossValue,");
            query.Append("iif(a.TransactionTypeID=3, a.ReceiptValue, 0) as ReceiptValue,");
            query.Append("iif(a.TransactionTypeID=1,-(a.SalesNetValue + a.SalesTaxValue), a.ReceiptValue) as TotalValue,");
            query.Append("a.SalesTaxValue, a.SageNominalCode, a.SageDepartment, a.SageBankAccountNumber as BankAccountNumber, a.IsValueModified, a.ShopID");
            query.AppendLine();
            query.AppendLine("from\tRCPostedTransaction a, SysShop c");
            query.AppendLine("where   a.ShopID = c.ShopID");
            query.AppendLine(String.Format("and\tTransactionDate between #{0}# and #{1}#", fromDate.ToString("MM/dd/yyyy", CultureInfo.InvariantCulture), toDate.ToString("MM/dd/yyyy", CultureInfo.InvariantCulture)));

            if (tranType != TransactionTypeEnum.None)
            {
                query.AppendLine(String.Format("and     a.TransactionTypeID = {0}", Convert.ToInt32(tranType).ToString()));
            }
            if (shopID != 0)
            {
                query.AppendLine(String.Format("and     a.ShopID = {0}", shopID.ToString()));
            }
            // Drops rows whose net sales and receipt are both zero, including a row that has only
            // tax. The pending detail query keeps such rows.
            query.AppendLine(" and (a.SalesNetValue<>0 or a.ReceiptValue<>0)");

            query.AppendLine("order by c.ShopCode, a.TransactionDate desc, a.TransactionTypeID, a.IntegartionDescription");
            return query.ToString();
        }

        /// <summary>
        /// Counts rows for an exact shop and date, using the same month-first date literal as the
        /// other builders.
        /// </summary>
        private static string BuildDataAlreadyImportedQuery(string tableName, int shopID, System.DateTime date)
        {
            return string.Format("select count(*) from {0} where {1}={2} and {3}=#{4}#", tableName, "ShopID", shopID.ToString(), "TransactionDate", date.ToString("MM/dd/yyyy", CultureInfo.InvariantCulture));
        }
        #endregion

        #region Delete

        /// <summary>
        /// Removes pending transaction rows and pending split rows for one date, either for one
        /// shop or, with shopID 0, for every shop. With useTransaction false, the two deletes run
        /// inside whatever transaction the caller has open, which is how Post uses this method.
        /// </summary>
        public static void Delete(int shopID, DateTime transactionDate, bool useTransaction)
        {
            try
            {
                if (useTransaction) DataServer.BeginTransaction();

                // Both templates start in the shop-and-date form. The shopID 0 branch swaps in a
                // date-only form with three placeholders.
                string tranSql = "delete from {0} where {1}={2} and {3}=#{4}#";
                string splitSql = "delete from {0} where {1}={2} and {3}=#{4}#";

                if (shopID == 0)
                {
                    tranSql = "delete from {0} where {1}=#{2}#";
                    splitSql = "delete from {0} where {1}=#{2}#";

                    tranSql = String.Format(tranSql, "[RCPendingTransaction]", "TransactionDate", transactionDate.ToString("MM/dd/yyyy", CultureInfo.InvariantCulture));
                    splitSql = String.Format(splitSql, "[RCPendingLodegmentSplit]", "TransactionDate", transactionDate.ToString("MM/dd/yyyy", CultureInfo.InvariantCulture));
                }
                else
                {
                    // Arguments go in as table, shop column, shop ID, date column and date,
                    // matching placeholders {0} to {4}.
                    tranSql = String.Format(tranSql, "[RCPendingTransaction]", "ShopID", shopID.ToString(), "TransactionDate", transactionDate.ToString("MM/dd/yyyy", CultureInfo.InvariantCulture));
                    splitSql = String.Format(splitSql, "[RCPendingLodegmentSplit]", "ShopID", shopID.ToString(), "TransactionDate", transactionDate.ToString("MM/dd/yyyy", CultureInfo.InvariantCulture));
                }

                // Transactions are deleted first, then splits. The second statement runs whether
                // or not the first removed anything.
                Obtaza.PrideLia.ComponentManager.PrepareSPCommand(tranSql).ExecuteNonQuery();
                Obtaza.PrideLia.ComponentManager.PrepareSPCommand(splitSql).ExecuteNonQuery();

                if (useTransaction) DataServer.Commit();
            }
            catch (Exception ex)
            {
                // Rolls back only when this call began the transaction; otherwise the exception is
                // left for the caller's own rollback.
                if (useTransaction) DataServer.Rollback();
                throw ex;
            }
        }
        #endregion

        #region Purge

        /// <summary>
        /// Works like Delete but against the posted transaction and posted split tables, so it
        /// removes rows that have already been posted.
        /// </summary>
        public static void Purge(int shopID, DateTime transactionDate, bool useTransaction)
        {
            try
            {
                if (useTransaction) DataServer.BeginTransaction();

                string tranSql = "delete from {0} where {1}={2} and {3}=#{4}#";
                string splitSql = "delete from {0} where {1}={2} and {3}=#{4}#";

                if (shopID == 0)
                {
                    tranSql = "delete from {0} where {1}=#{2}#";
                    splitSql = "delete from {0} where {1}=#{2}#";

                    tranSql = String.Format(tranSql, "[RCPostedTransaction]", "TransactionDate", transactionDate.ToString("MM/dd/yyyy", CultureInfo.InvariantCulture));
                    splitSql = String.Format(splitSql, "[RCPostedLodegmentSplit]", "TransactionDate", transactionDate.ToString("MM/dd/yyyy", CultureInfo.InvariantCulture));
                }
                else
                {
                    tranSql = String.Format(tranSql, "[RCPostedTransaction]", "ShopID", shopID.ToString(), "TransactionDate", transactionDate.ToString("MM/dd/yyyy", CultureInfo.InvariantCulture));
                    splitSql = String.Format(splitSql, "[RCPostedLodegmentSplit]", "ShopID", shopID.ToString(), "TransactionDate", transactionDate.ToString("MM/dd/yyyy", CultureInfo.InvariantCulture));
                }

                Obtaza.PrideLia.ComponentManager.PrepareSPCommand(tranSql).ExecuteNonQuery();
                Obtaza.PrideLia.ComponentManager.PrepareSPCommand(splitSql).ExecuteNonQuery();

                if (useTransaction) DataServer.Commit();
            }
            catch (Exception ex)
            {
                if (useTransaction) DataServer.Rollback();
                throw ex;
            }
        }
        #endregion

        #region Post

        /// <summary>
        /// Moves one date's pending rows, for one shop or all shops with shopID 0, into the posted
        /// tables: it copies transactions, copies splits, then deletes the pending rows. All three
        /// steps sit in one DataServer transaction and are rolled back together on any exception.
        /// The copies must come before the delete, or the rows would be gone before they are read.
        /// </summary>
        public static void Post(int shopID, DateTime transactionDate, int sageURN)
        {
            try
            {
                DataServer.BeginTransaction();

                // Transactions are copied before splits. Both copies read the pending tables,
                // which Delete clears only afterwards.
                Obtaza.PrideLia.ComponentManager.PrepareSPCommand(BuildPostingQuery(shopID, transactionDate, sageURN)).ExecuteNonQuery();
                Obtaza.PrideLia.ComponentManager.PrepareSPCommand(BuildPostingSplitsQuery(shopID, transactionDate, sageURN)).ExecuteNonQuery();

                // Passing false means Delete neither begins nor commits, leaving the commit or
                // rollback of all three steps to this method.
                Delete(shopID, transactionDate, false);

                DataServer.Commit();
            }
            catch (Exception ex)
            {
                DataServer.Rollback();
                throw ex;
            }
        }
        #endregion

        #region BuildPostingQuery

        /// <summary>
        /// Builds the INSERT ... SELECT that copies pending rows into RCPostedTransaction. Type,
        /// integration codes and description are taken from the type link as it stands now, and
        /// each row is stamped with the poster, the time and the Sage URN.
        /// </summary>
        public static string BuildPostingQuery(int shopID, DateTime transactionDate, int sageURN)
        {
            StringBuilder query = new StringBuilder();
            query.AppendLine("insert into RCPostedTransaction");
            query.AppendLine("\t(ShopID, TransactionDate, TransactionTypeID, IntegrationValue, IntegrationTaxValue, ");
            query.AppendLine("\tIntegrationCode, IntegrationCodeTax, IntegartionDescription, ");
            query.AppendLine("\tSalesNetValue, SalesTaxValue, ReceiptValue, ");
            query.AppendLine("\tSageTaxCode, SageNominalCode, SageNominalDescr, SageDepartment, SageBankAccountNumber, ");
            query.AppendLine("\tPostedBy, PostedOn, PostedURN, ");
            query.AppendLine("\tIsValueModified, ModifiedBy, LoginName, RecordTimeStamp)");
            query.AppendLine("select\ta.ShopID, a.TransactionDate, b.TransactionTypeID, a.IntegrationValue, a.IntegrationTaxValue, ");
            query.AppendLine("\tb.IntegrationCode, b.IntegrationCodeTax, b.Description as IntegartionDescription,");
            query.AppendLine("\ta.SalesNetValue, a.SalesTaxValue, a.ReceiptValue, ");
            query.AppendLine("\ta.SageTaxCode, a.SageNominalCode, a.SageNominalDescr, a.SageDepartment, a.SageBankAccountNumber as SageBankAccountNumber,");
            // The Sage user name is inlined as a quoted literal with single quotes doubled, and a
            // null name becomes an empty string. PostedOn and RecordTimeStamp come from the SQL
            // engine's Now(), not from .NET.
            query.AppendLine(string.Format("\t'{0}' as PostedBy, Now() as PostedOn, {1} as PostedURN,", (SageApplication.SageUserName ?? string.Empty).Replace("'", "''"), sageURN.ToString()));
            query.AppendLine("\ta.IsValueModified, a.ModifiedBy, a.LoginName, Now() as RecordTimeStamp");

            // The inner joins mean that only pending rows with a matching type link and a matching
            // shop are copied.
            query.AppendLine("from\tRCPendingTransaction a, RCTransactionTypeLink b, SysShop c");
            query.AppendLine("where   a.TransactionTypeLinkID = b.TransactionTypeLinkID");
            query.AppendLine("and\ta.ShopID = c.ShopID");

            if (shopID != 0)
                query.AppendLine(String.Format("and\ta.ShopID = {0}", shopID.ToString()));

            query.AppendLine(String.Format("and\ta.TransactionDate = #{0}#", transactionDate.ToString("MM/dd/yyyy", CultureInfo.InvariantCulture)));

            return query.ToString();
        }
        #endregion BuildPostingQuery

        #region BuildPostingSplitsQuery

        /// <summary>
        /// Copies pending split rows for the same shop and date into RCPostedLodegmentSplit,
        /// replacing the type link ID with the link's IntegrationCode. Unlike the transaction copy,
        /// it does not join SysShop.
        /// </summary>
        public static string BuildPostingSplitsQuery(int shopID, DateTime transactionDate, int sageURN)
        {
            StringBuilder query = new StringBuilder();
            query.AppendLine("insert into RCPostedLodegmentSplit");
            query.AppendLine("\t(ShopID, TransactionDate, IntegrationCode, ReceiptValue, ReceiptReference, IsValueModified, ModifiedBy, LoginName, RecordTimeStamp)");
            query.AppendLine("select\ta.ShopID, a.TransactionDate, b.IntegrationCode, a.ReceiptValue, a.ReceiptReference, a.IsValueModified, a.ModifiedBy, a.LoginName, Now() as RecordTimeStamp");

            query.AppendLine("from\tRCPendingLodegmentSplit a, RCTransactionTypeLink b");
            query.AppendLine("where   a.TransactionTypeLinkID = b.TransactionTypeLinkID");

            query.AppendLine(String.Format("and\ta.TransactionDate = #{0}#", transactionDate.ToString("MM/dd/yyyy", CultureInfo.InvariantCulture)));

            if (shopID != 0)
                query.AppendLine(String.Format("and\ta.ShopID = {0}", shopID.ToString()));

            return query.ToString();
        }
        #endregion BuildPostingSplitsQuery

        #region SelectPostingData_InvoiceDetails

        /// <summary>
        /// Pending type 1 sales rows with positive net, grouped for posting as invoice lines.
        /// SelectPostingData_CreditDetails returns the negative-net rows, so a row with net exactly
        /// zero appears in neither result.
        /// </summary>
        public static DataTable SelectPostingData_InvoiceDetails(int shopID, DateTime transactionDate)
        {
            OleDbDataAdapter dataAdapter = new OleDbDataAdapter(PrepareCommand(BuildSelectPostingQuery_InvoiceCreditDetails(shopID, transactionDate, false)));
            DataTable table = new DataTable();
            dataAdapter.Fill(table);

            return table;
        }
        #endregion

        #region SelectPostingData_CreditDetails

        public static DataTable SelectPostingData_CreditDetails(int shopID, DateTime transactionDate)
        {
            OleDbDataAdapter dataAdapter = new OleDbDataAdapter(PrepareCommand(BuildSelectPostingQuery_InvoiceCreditDetails(shopID, transactionDate, true)));
            DataTable table = new DataTable();
            dataAdapter.Fill(table);

            return table;
        }
        #endregion

        #region SelectPostingData_ReceiptSummary

        /// <summary>
        /// Pending type 3 rows with a positive receipt value, summed per type link and bank
        /// account. The payment variant below takes the negative values.
        /// </summary>
        public static DataTable SelectPostingData_ReceiptSummary(int shopID, DateTime transactionDate)
        {
            OleDbDataAdapter dataAdapter = new OleDbDataAdapter(PrepareCommand(BuildSelectPostingQuery_ReceiptPaymentSummary(shopID, transactionDate, false)));
            DataTable table = new DataTable();
            dataAdapter.Fill(table);

            return table;
        }
        #endregion

        #region SelectPostingData_PaymentSummary

        public static DataTable SelectPostingData_PaymentSummary(int shopID, DateTime transactionDate)
        {
            OleDbDataAdapter dataAdapter = new OleDbDataAdapter(PrepareCommand(BuildSelectPostingQuery_ReceiptPaymentSummary(shopID, transactionDate, true)));
            DataTable table = new DataTable();
            dataAdapter.Fill(table);

            return table;
        }
        #endregion

        #region SelectPostingData_TillDifferenceDetails

        /// <summary>
        /// For each shop and department, gross sales minus receipts for the date. isCredit true
        /// keeps the groups where that figure is positive and false keeps those where it is
        /// negative, so balanced groups are dropped.
        /// </summary>
        public static DataTable SelectPostingData_TillDifferenceDetails(int shopID, DateTime transactionDate, bool isCredit)
        {
            OleDbDataAdapter dataAdapter = new OleDbDataAdapter(PrepareCommand(BuildSelectPostingQuery_TillDifferenceDetails(shopID, transactionDate, isCredit)));
            DataTable table = new DataTable();
            dataAdapter.Fill(table);

            return table;
        }
        #endregion

        #region BuildSelectPostingQuery_ReceiptPaymentSummary

        /// <summary>
        /// Sums ReceiptValue per shop, date, type link, description, bank account and shop code.
        /// Example: receipts of 40 and 25 on the same link and bank account give one row of 65,
        /// while a -10 on that link appears only in the payment result.
        /// </summary>
        private static string BuildSelectPostingQuery_ReceiptPaymentSummary(int shopID, DateTime transactionDate, bool isPayment)
        {
            StringBuilder query = new StringBuilder();
            query.AppendLine("select\ta.ShopID, c.ShopCode, a.TransactionDate, b.TransactionTypeLinkID, b.Description, ");
            query.AppendLine("\tsum(a.ReceiptValue) as ReceiptValue, ");
            query.AppendLine("\ta.SageBankAccountNumber as BankAccountNumber");

            query.AppendLine("from\tRCPendingTransaction a, RCTransactionTypeLink b, SysShop c");
            query.AppendLine("where   a.TransactionTypeLinkID = b.TransactionTypeLinkID");
            query.AppendLine("and\ta.ShopID = c.ShopID");

            if (shopID != 0)
                query.AppendLine(String.Format("and\ta.ShopID = {0}", shopID.ToString()));

            query.AppendLine("and     b.TransactionTypeID = 3");

            if (isPayment)
                query.AppendLine("and \ta.ReceiptValue < 0");
            else
                query.AppendLine("and \ta.ReceiptValue > 0");

            query.AppendLine(String.Format("and\ta.TransactionDate = #{0}#", transactionDate.ToString("MM/dd/yyyy", CultureInfo.InvariantCulture)));
            query.AppendLine("group by a.ShopID, a.TransactionDate, b.TransactionTypeLinkID, a.SageBankAccountNumber, b.Description, c.ShopCode");
            query.AppendLine("order by a.ShopID, a.TransactionDate, b.TransactionTypeLinkID");
            return query.ToString();
        }
        #endregion

        #region BuildSelectPostingQuery_InvoiceCreditDetails

        /// <summary>
        /// Sums net and tax per shop, tax code, nominal code, department and description. Date and
        /// type are fixed by the filters, so grouping on them adds no split. Example: two invoice
        /// rows with net 30 and 20 and the same codes and description become one row with net 50.
        /// </summary>
        private static string BuildSelectPostingQuery_InvoiceCreditDetails(int shopID, DateTime transactionDate, bool isCredit)
        {
            StringBuilder query = new StringBuilder();
            query.AppendLine("select\ta.ShopID, b.Description, sum(a.SalesNetValue) as SalesNetValue, sum(a.SalesTaxValue) as SalesTaxValue,");
            query.AppendLine("\ta.SageTaxCode, a.SageNominalCode, a.SageDepartment");
            query.AppendLine("from\tRCPendingTransaction a, RCTransactionTypeLink b, SysShop c");
            query.AppendLine("where   a.TransactionTypeLinkID = b.TransactionTypeLinkID");
            query.AppendLine("and\ta.ShopID = c.ShopID");

            if (shopID != 0)
                query.AppendLine(String.Format("and\ta.ShopID = {0}", shopID.ToString()));

            query.AppendLine("and     b.TransactionTypeID = 1");

            if (isCredit)
                query.AppendLine("and \ta.SalesNetValue < 0");
            else
                query.AppendLine("and \ta.SalesNetValue > 0");

            query.AppendLine(String.Format("and\ta.TransactionDate = #{0}#", transactionDate.ToString("MM/dd/yyyy", CultureInfo.InvariantCulture)));
            query.AppendLine("group by a.ShopID, a.TransactionDate, b.TransactionTypeID, a.SageTaxCode, a.SageNominalCode, a.SageDepartment, b.Description");
            query.AppendLine("order by a.ShopID, a.SageNominalCode, a.SageDepartment, a.SageTaxCode");
            return query.ToString();
        }
        #endregion

        #region BuildSelectPostingQuery_TillDifferenceDetails

        /// <summary>
        /// The sign here is gross minus receipts, the opposite of TillDifference in the summary
        /// queries. Example: gross 120 and receipts 115 give 5, which lands in the isCredit true
        /// result; receipts of 125 give -5, which lands in the false result.
        /// </summary>
        private static string BuildSelectPostingQuery_TillDifferenceDetails(int shopID, DateTime transactionDate, bool isCredit)
        {
            StringBuilder query = new StringBuilder();
            query.AppendLine("select\tb.ShopCode, ((sum(a.SalesNetValue) + sum(a.SalesTaxValue)) - sum(a.ReceiptValue)) as TillDifference, a.SageDepartment");
            query.AppendLine("from\tRCPendingTransaction a, SysShop b");
            query.AppendLine("where\ta.ShopID = b.ShopID");

            if (shopID != 0)
                query.AppendLine(String.Format("and\ta.ShopID = {0}", shopID.ToString()));
            query.AppendLine(String.Format("and\ta.TransactionDate = #{0}#", transactionDate.ToString("MM/dd/yyyy", CultureInfo.InvariantCulture)));
            query.AppendLine("group by  b.ShopCode, a.SageDepartment");
            // HAVING filters on the group sums, so a department whose rows cancel to zero appears
            // in neither result.
            if (isCredit)
                query.AppendLine("having ((sum(a.SalesNetValue) + sum(a.SalesTaxValue)) - sum(a.ReceiptValue)) > 0");
            else
                query.AppendLine("having ((sum(a.SalesNetValue) + sum(a.SalesTaxValue)) - sum(a.ReceiptValue)) < 0");

            query.AppendLine("order by  b.ShopCode, a.SageDepartment");
            return query.ToString();
        }
        #endregion

        #region GetMinMaxPendingDates

        /// <summary>
        /// Earliest and latest pending transaction dates, for one shop or, with shopID 0, for all
        /// shops. The aggregate columns are unnamed, and GatTransactionRange reads them by position
        /// as [0] and [1].
        /// </summary>
        public static DataTable GetMinMaxPendingDates(int shopID)
        {
            StringBuilder query = new StringBuilder();
            query.AppendLine(string.Format("select min({0}), max({0}) from {1}", "TransactionDate", "[RCPendingTransaction]"));

            if (shopID != 0)
                query.AppendLine(String.Format("where\t{0} = {1}", "ShopID", shopID.ToString()));

            OleDbDataAdapter dataAdapter = new OleDbDataAdapter(PrepareCommand(query.ToString()));
            DataTable table = new DataTable();
            dataAdapter.Fill(table);

            return table;
        }
        #endregion

        #region GetMinMaxPostedDates

        /// <summary>
        /// Posted counterpart of GetMinMaxPendingDates, with the same one-row, positional-column
        /// result.
        /// </summary>
        public static DataTable GetMinMaxPostedDates(int shopID)
        {
            StringBuilder query = new StringBuilder();
            query.AppendLine(string.Format("select min({0}), max({0}) from {1}", "TransactionDate", "[RCPostedTransaction]"));

            if (shopID != 0)
                query.AppendLine(String.Format("where\t{0} = {1}", "ShopID", shopID.ToString()));

            OleDbDataAdapter dataAdapter = new OleDbDataAdapter(PrepareCommand(query.ToString()));
            DataTable table = new DataTable();
            dataAdapter.Fill(table);

            return table;
        }
        #endregion GetMinMaxPostedDates

        #region GetMonthCalendarStart

        /// <summary>
        /// Returns the Monday on or before the first day of the given month; only the year and
        /// month of the argument matter. Example: if the 1st is a Monday it is returned unchanged,
        /// and if it is a Sunday the loop steps back six days, which is its maximum.
        /// </summary>
        public static DateTime GetMonthCalendarStart(DateTime month)
        {
            DateTime mF = new DateTime(month.Year, month.Month, 1);

            while (mF.DayOfWeek != DayOfWeek.Monday)
            {
                mF = mF.AddDays(-1);
            }

            return mF;
        }
        #endregion GetMonthCalendarStart

        #region PrepareCommand

        /// <summary>
        /// Commands built here are bound to DataServer.ActiveConnection and keep the default
        /// CommandType.Text and the default timeout.
        /// </summary>
        private static OleDbCommand PrepareCommand(string sql)
        {
            return new OleDbCommand(sql, DataServer.ActiveConnection);
        }
        #endregion
    }
}
