/*
 * Holds the lines of one query transaction in a data-bound collection. New items are marked as
 * added rows, and LoadByQueryTransaction fills the collection with one header's lines in
 * LineNumber order.
 */
using System;
using System.Data;

using Obtaza.PrideLia;
using Obtaza.PrideLia.Franchise.PersistentObjects;

using SageL50Shell.Core;

namespace Obtaza.PrideLia.Franchise.BusinessObjects
{
    /// <summary>
    /// Collection of query lines, bound to the shared Component.DataServer connection.
    /// </summary>
    public class FCQueryTransactionLines : PersistentFCQueryTransactionLineCollection<FCQueryTransactionLine>
    {
        public FCQueryTransactionLines()
            : base(Component.DataServer) { }

        /// <summary>
        /// New items added through the binding list are flagged as Added, so they are treated as
        /// new rows when they are updated.
        /// </summary>
        protected override object AddNewCore()
        {
            FCQueryTransactionLine newCollectionItem = (FCQueryTransactionLine)base.AddNewCore();
            newCollectionItem.RowState = DataRowState.Added;
            return newCollectionItem;
        }

        /// <summary>
        /// The ID is a number formatted straight into the SQL text. The return value is the base
        /// Load result.
        /// </summary>
        public Boolean LoadByQueryTransaction(Int64 queryTransactionID)
        {
            String dataFilter = "select * from {0} where {1}={2} order by {3}";
            dataFilter = String.Format(dataFilter
                                      , "[FCQueryTransactionLine]"
                                      , "QueryTransactionID", queryTransactionID
                                      , "LineNumber");

            return base.Load(base.PrepareTextCommand(dataFilter));
        }
    }
}
