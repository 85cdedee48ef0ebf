/*
 * Holds one posted transaction with its type as an enum, its shop and its splits. Shop and Splits
 * load on first access, and Populate clears both caches. Splits are matched by shop, date and
 * integration code, not by the type link used for pending transactions.
 */
using Obtaza.PrideLia.BusinessObjects;

namespace Obtaza.PrideLia.Retail.BusinessObjects
{
    public class RCPostedTransaction : PersistentObjects.PersistentRCPostedTransaction
    {

        #region Private Fields
        private RCPostedLodegmentSplits _splits;
        private SysShop _shop;
        #endregion

        
        public TransactionTypeEnum TransactionType
        {
            // The cast assumes each TransactionTypeID value matches a TransactionTypeEnum member;
            // an unmatched number still casts, just without a named member.
            get { return (TransactionTypeEnum)TransactionTypeID; }
        }

        public RCPostedLodegmentSplits Splits
        {
            get
            {
                if (_splits == null)
                {
                    _splits = new RCPostedLodegmentSplits();
                    _splits.Load(ShopID, TransactionDate, IntegrationCode);
                }

                return _splits;
            }
        }

        public SysShop Shop
        {
            get
            {
                if (_shop == null)
                {
                    var shops = new SysShops();
                    if (shops.Load(ShopID))
                        _shop = shops.First;
                }

                return _shop;
            }
        }


        protected override void Populate(System.Data.OleDb.OleDbDataReader reader)
        {
            _shop = null;
            _splits = null;

            base.Populate(reader);
        }
    }
}
