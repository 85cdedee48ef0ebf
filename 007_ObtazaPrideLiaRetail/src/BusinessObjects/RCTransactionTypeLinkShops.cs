/*
 * Holds the shop links of one transaction-type link and loads them by that link's ID, on
 * DataServer or on a given connection.
 */
using System.Data;
using Obtaza.Data.Core;
using Obtaza.PrideLia.Retail.PersistentObjects;
using static SageL50Shell.Core.Component;

namespace Obtaza.PrideLia.Retail.BusinessObjects
{
	public class RCTransactionTypeLinkShops: PersistentRCTransactionTypeLinkShopCollection<RCTransactionTypeLinkShop>
	{
        public RCTransactionTypeLinkShops()
            : base(DataServer)
		{
        }
        public RCTransactionTypeLinkShops(OleDbServerConnection connection)
            : base(connection)
        {
        }
        /// <summary>
        /// Items added through the binding list are marked Added, so a later save knows they are
        /// new rows.
        /// </summary>
        protected override object AddNewCore()
        {
            RCTransactionTypeLinkShop link = (RCTransactionTypeLinkShop)base.AddNewCore();
            link.RowState = DataRowState.Added;
            return link;
        }        
        #region Methods
        /// <summary>
        /// Loads every shop row whose TransactionTypeLinkID matches. The result of the base Load is
        /// returned unchanged.
        /// </summary>
        public bool LoadByTranLink(long transactionTypeLinkID)
        {
            string sql = string.Format("select * from {0} where {1}={2}",
                "[RCTransactionTypeLinkShop]", "TransactionTypeLinkID", transactionTypeLinkID);
            return Load(PrepareTextCommand(sql));
        }
        /// <summary>
        /// Linear search that returns the first item with the given ShopID, or null when none
        /// matches.
        /// </summary>
        public RCTransactionTypeLinkShop FindInCollection(int shopID)
        {
            foreach(RCTransactionTypeLinkShop item in this)
            {
                if(item.ShopID==shopID)
                {
                    return item;
                }
            }
            return null;
        }
        #endregion
    }
}
