/*
 * Loads posted transactions over the shared DataServer and runs count and earliest-date queries on
 * the posted table. In the static helpers a shopID of zero or less means all shops.
 */
using System;
using System.Linq;
using static SageL50Shell.Core.Component;
using Obtaza.Data.Core;
using System.Data;
using System.Data.OleDb;
using Obtaza.PrideLia.Retail.PersistentObjects;

namespace Obtaza.PrideLia.Retail.BusinessObjects
{
    public class RCPostedTransactions: PersistentRCPostedTransactionCollection<RCPostedTransaction>
    {
        #region Constructors
        public RCPostedTransactions()
            : base(DataServer)
        {
        }
        #endregion

        #region Protected Methods
        protected override object AddNewCore()
        {
            var pending = (RCPostedTransaction)base.AddNewCore();
            pending.RowState = DataRowState.Added;

            return pending;
        }
        #endregion

        #region Public Methods
        public static RCPostedTransaction Fetch(long postedTransactionID)
        {
            var transactions = new RCPostedTransactions();

            // Convert.ToInt32 throws OverflowException for IDs outside the int range; null is
            // returned when no row loads.
            if (transactions.Load(Convert.ToInt32(postedTransactionID)))
                return transactions.First;

            return null;
        }

        public static int CountTransactions(int shopID, DateTime date)
        {
            // The date is passed as an OleDb parameter, matched by position, and the shop filter
            // is appended inline only when shopID is positive.
            string sql = string.Format("select count(*) from {0} where {1}=@{1}", "[" + RCPostedTransaction.TABLE_Name + "]", RCPostedTransaction.FIELD_TransactionDate);
            if (shopID > 0)
                sql = string.Format("{0} and {1}={2}", sql, RCPostedTransaction.FIELD_ShopID, shopID);

            var command = Obtaza.PrideLia.ComponentManager.PrepareSPCommand(sql);
            command.Parameters.Add(new OleDbParameter("TransactionDate", date));

            return Obtaza.PrideLia.ComponentManager.ExecuteScalarAsInt(command);
        }

        public static DateTime GetEarliest(int shopID)
        {
            // Returns the earliest posted transaction date, limited to one shop when shopID is
            // positive.
            string sql = string.Format("select min({1}) from {0}", "[" + RCPostedTransaction.TABLE_Name + "]", RCPostedTransaction.FIELD_TransactionDate);
            if (shopID > 0)
                sql = string.Format("{0} where {1}={2}", sql, RCPostedTransaction.FIELD_ShopID, shopID);


            return Obtaza.PrideLia.ComponentManager.ExecuteScalarAsDateTime(Obtaza.PrideLia.ComponentManager.PrepareSPCommand(sql));
        }
        #endregion
    }
}
