/*
 * Loads posted lodgement splits over the shared DataServer and marks new ones as Added.
 */
using System;
using System.Globalization;
using System.Linq;
using static SageL50Shell.Core.Component;
using Obtaza.Data.Core;
using System.Data;
using System.Data.OleDb;
using Obtaza.PrideLia.Retail.PersistentObjects;

namespace Obtaza.PrideLia.Retail.BusinessObjects
{
    public class RCPostedLodegmentSplits: PersistentRCPostedLodegmentSplitCollection<RCPostedLodegmentSplit>
    {
        #region Constructors
        public RCPostedLodegmentSplits()
            : base(DataServer)
        {
        }
        #endregion

        #region Protected Methods
        protected override object AddNewCore()
        {
            var split = (RCPostedLodegmentSplit)base.AddNewCore();
            split.RowState = DataRowState.Added;

            return split;
        }
        #endregion

        public bool Load(int shopID, DateTime transactionDate, string integrationCode)
        {
            // Shop and date are written inline, with the date as a #MM/dd/yyyy# literal in the
            // invariant culture. The integration code is the only value passed as a parameter.
            string query = "select * from {0} where {1}={2} and {3}=#{4}# and {5}=@{5} order by {6}";
            query = string.Format(query, _tableName, RCPendingTransaction.FIELD_ShopID, shopID, RCPendingTransaction.FIELD_TransactionDate, transactionDate.ToString("MM/dd/yyyy", CultureInfo.InvariantCulture), "IntegrationCode", "PostedLodgementSplitID");
            var command = PrepareTextCommand(query);
            // A null code is sent as an empty string, so the parameter always has a value and
            // matches rows with an empty code.
            command.Parameters.Add(new OleDbParameter("IntegrationCode", integrationCode ?? string.Empty));
            return base.Load(command);
        }
    }
}
