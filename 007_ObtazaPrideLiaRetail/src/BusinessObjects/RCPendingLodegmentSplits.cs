/*
 * Builds text queries that load pending lodgement splits. One Load gets the splits of a single
 * transaction by shop, date and type link. The other applies optional filters for a date range, a
 * shop and edited rows. Dates are written as #MM/dd/yyyy# literals with the invariant culture, so
 * the SQL does not depend on the machine's regional settings. Column names come from
 * RCPendingTransaction's field constants, so the split table is matched on those same names.
 */
using System;
using System.Globalization;
using System.Linq;
using System.Text;
using Obtaza.PrideLia.Retail.PersistentObjects;
using Obtaza.Data.Core;
using static SageL50Shell.Core.Component;

namespace Obtaza.PrideLia.Retail.BusinessObjects
{
    public class RCPendingLodegmentSplits: PersistentObjects.PersistentRCPendingLodegmentSplitCollection<RCPendingLodegmentSplit>
    {
        #region Constructors
        public RCPendingLodegmentSplits()
            : base(DataServer)
        {
        }

        public RCPendingLodegmentSplits(OleDbServerConnection connection)
            : base(connection)
        {
        }
        #endregion 
       
        #region Protected Methods
        protected override object AddNewCore()
        {
            var split = (RCPendingLodegmentSplit)base.AddNewCore();
            // Marks the new split as Added so its first Update inserts it.
            split.RowState = System.Data.DataRowState.Added;

            return split;
        }
        #endregion

        #region Public Methods
        public bool Load(int shopID, DateTime transactionDate, int transactionTypeID)
        {
            // Rows come back in split ID order; RCPendingTransaction.Splits uses this overload to
            // fetch the splits for its own key.
            string query = "select * from {0} where {1}={2} and {3}=#{4}# and {5}={6} order by {7}";
            query = string.Format(query, _tableName, RCPendingTransaction.FIELD_ShopID, shopID, RCPendingTransaction.FIELD_TransactionDate, transactionDate.ToString("MM/dd/yyyy", CultureInfo.InvariantCulture), RCPendingTransaction.FIELD_TransactionTypeLinkID, transactionTypeID, "PendingLodgementSplitID");
            return base.Load(PrepareTextCommand(query));
        }

        public bool Load(int shopID, DateTime transactionDateFrom, DateTime transactionDateTo, bool includeEdited)
        {
            var sb = new System.Text.StringBuilder();
            // "where 1=1" lets every optional filter below begin with "and", whatever mix of
            // filters is used.
            sb.AppendLine(string.Format("select * from {0} where 1=1", _tableName));

            // When includeEdited is false, only splits whose IsValueModified column is 0 are
            // returned.
            if (!includeEdited)
                sb.AppendLine(string.Format("and {0} = 0 ", RCPendingLodegmentSplit.FIELD_IsValueModified));
                

            // DateTime.MinValue means "no bound": both bounds give an inclusive between, one bound
            // gives >= or <=, and neither bound applies no date filter.
            if (transactionDateFrom > DateTime.MinValue && transactionDateTo > DateTime.MinValue)
                sb.AppendLine(string.Format("and {0} between #{1}# and #{2}#", RCPendingTransaction.FIELD_TransactionDate, transactionDateFrom.ToString("MM/dd/yyyy", CultureInfo.InvariantCulture), transactionDateTo.ToString("MM/dd/yyyy", CultureInfo.InvariantCulture)));
            else
                if (transactionDateFrom > DateTime.MinValue)
                    sb.AppendLine(string.Format("and {0} >= #{1}#", RCPendingTransaction.FIELD_TransactionDate, transactionDateFrom.ToString("MM/dd/yyyy", CultureInfo.InvariantCulture)));
                else
                    if (transactionDateTo > DateTime.MinValue)
                        sb.AppendLine(string.Format("and {0} <= #{1}#", RCPendingTransaction.FIELD_TransactionDate, transactionDateTo.ToString("MM/dd/yyyy", CultureInfo.InvariantCulture)));

            // A shopID of zero or less returns splits for every shop.
            if (shopID > 0)
                sb.AppendLine(string.Format("and {0} = {1}", RCPendingTransaction.FIELD_ShopID, shopID));
            
            sb.AppendLine(string.Format("order by {0}, {1}, {2}", RCPendingTransaction.FIELD_TransactionDate, RCPendingTransaction.FIELD_ShopID, "PendingLodgementSplitID"));

            return base.Load(PrepareTextCommand(sb.ToString()));
        }
        #endregion
    }
}
