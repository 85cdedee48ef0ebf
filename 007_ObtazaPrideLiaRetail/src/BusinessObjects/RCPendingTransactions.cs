/*
 * Loads pending transactions by ID or by their shop, date and type-link key, and runs count and
 * min/max date queries on the pending table. The static helpers build SQL over the table name in
 * brackets and run it through ComponentManager. In these helpers a shopID of zero or less means
 * all shops.
 */
using System;
using System.Globalization;
using System.Linq;
using System.Text;
using static SageL50Shell.Core.Component;
using Obtaza.Data.Core;
using System.Data;
using System.Data.OleDb;

namespace Obtaza.PrideLia.Retail.BusinessObjects
{
    public class RCPendingTransactions : PersistentObjects.PersistentRCPendingTransactionCollection<RCPendingTransaction>
    {
        #region Constructors
        public RCPendingTransactions()
            : base(DataServer)
        {
        }

        public RCPendingTransactions(OleDbServerConnection connection)
            : base(connection)
        {
        }
        #endregion

        #region Protected Methods
        protected override object AddNewCore()
        {
            // Marks the new transaction as Added so RCPendingTransaction.Update fills its Sage
            // codes on the first save.
            var pending = (RCPendingTransaction)base.AddNewCore();
            pending.RowState = DataRowState.Added;

            return pending;
        }
        #endregion

        #region Public Methods
        public static RCPendingTransaction Fetch(long pendingTransactionID)
        {
            var transactions = new RCPendingTransactions();

            // Convert.ToInt32 throws OverflowException for IDs outside the int range; null is
            // returned when no row loads.
            if (transactions.Load(Convert.ToInt32(pendingTransactionID)))
                return transactions.First;

            return null;
        }

        /// <summary>
        /// Gets the transaction with an exact shop, date and type link, the same key its splits are
        /// loaded by.
        /// </summary>
        public bool Load(int shopID, DateTime transactionDate, int transactionTypeLinkID)
        {
            var sb = new System.Text.StringBuilder();
            sb.AppendLine(string.Format("select * from {0}", _tableName));
            sb.AppendLine(string.Format("where {0} = {1}", RCPendingTransaction.FIELD_ShopID, shopID));
            sb.AppendLine(string.Format("and {0} = #{1}#", RCPendingTransaction.FIELD_TransactionDate, transactionDate.ToString("MM/dd/yyyy", CultureInfo.InvariantCulture)));
            sb.AppendLine(string.Format("and {0} = {1}", RCPendingTransaction.FIELD_TransactionTypeLinkID, transactionTypeLinkID));
            
            return base.Load(PrepareTextCommand(sb.ToString()));
        }

        public static int CountTransactions(int shopID, DateTime date)
        {
            // The date goes in as an OleDb parameter, matched by position, while the shop ID is
            // written inline because it is an int.
            string sql = string.Format("select count(*) from {0} where {1}=@{1}", "[" + RCPendingTransaction.TABLE_Name + "]", RCPendingTransaction.FIELD_TransactionDate); 
            if (shopID > 0)
                sql = string.Format("{0} and {1}={2}", sql, RCPendingTransaction.FIELD_ShopID, shopID);

            var command = Obtaza.PrideLia.ComponentManager.PrepareSPCommand(sql);
            command.Parameters.Add(new OleDbParameter("TransactionDate", date));

            return Obtaza.PrideLia.ComponentManager.ExecuteScalarAsInt(command);
        }

        public static DateTime GetEarliest(int shopID)
        {
            // Returns the earliest stored transaction date, limited to one shop when shopID is
            // positive.
            string sql = string.Format("select min({1}) from {0}", "[" + RCPendingTransaction.TABLE_Name + "]", RCPendingTransaction.FIELD_TransactionDate);
            if (shopID > 0)
                sql = string.Format("{0} where {1}={2}", sql, RCPendingTransaction.FIELD_ShopID, shopID);


            return Obtaza.PrideLia.ComponentManager.ExecuteScalarAsDateTime(Obtaza.PrideLia.ComponentManager.PrepareSPCommand(sql));
        }

        public static DateTime GetLates(int shopID)
        {
            // Mirrors GetEarliest with max, giving the latest stored transaction date.
            string sql = string.Format("select max({1}) from {0}", "[" + RCPendingTransaction.TABLE_Name + "]", RCPendingTransaction.FIELD_TransactionDate);
            if (shopID > 0)
                sql = string.Format("{0} where {1}={2}", sql, RCPendingTransaction.FIELD_ShopID, shopID);


            return Obtaza.PrideLia.ComponentManager.ExecuteScalarAsDateTime(Obtaza.PrideLia.ComponentManager.PrepareSPCommand(sql));
        }
        #endregion
    }
}
