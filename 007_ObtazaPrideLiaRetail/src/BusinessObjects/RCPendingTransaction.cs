/*
 * Holds one pending lodgement or sales transaction with lazily loaded links to its transaction
 * type, shop and splits. When AssignParallelConnection has set a connection, every lazy load and
 * UpdateSplits use it, and UpdateSplits leaves transaction control to the caller. On insert,
 * Update copies the Sage department, tax, nominal and bank codes from the shop and the type link.
 * UpdateSplits checks that the splits add up, then saves them inside one database transaction,
 * rolling back and rethrowing on any failure. Populate clears all cached links so they reload for
 * the new row.
 */
using System;
using Obtaza.PrideLia.BusinessObjects;
using Obtaza.PrideLia;
using Obtaza.Data.Core;
using static SageL50Shell.Core.Component;

namespace Obtaza.PrideLia.Retail.BusinessObjects
{
    public class RCPendingTransaction : PersistentObjects.PersistentRCPendingTransaction
    {
        #region Private Fields
        /// <summary>
        /// Stays null unless a caller assigns one; null means the shared DataServer is used and
        /// UpdateSplits manages its own transaction.
        /// </summary>
        private OleDbServerConnection _connection;
        private RCTransactionTypeLink _tranTypeLink;
        private SysShop _shop;
        private RCPendingLodegmentSplits _splits;
        #endregion

        public RCTransactionTypeLink TransactionTypeLink
        {
            get
            {
                if (_tranTypeLink == null)
                {
                    RCTransactionTypeLinks links = null;
                    if (_connection == null)
                        links = new RCTransactionTypeLinks();
                    else
                        links = new RCTransactionTypeLinks(_connection);

                    // If the load finds nothing, the field stays null and the next access queries
                    // again.
                    if (links.Load(TransactionTypeLinkID))
                        _tranTypeLink = links.First;                
                }

                return _tranTypeLink;
            }
        }

        public SysShop Shop
        {
            get
            {
                if (_shop == null)
                {
                    SysShops shops = null;
                    if (_connection == null)
                        shops = new SysShops();
                    else
                        shops = new SysShops(_connection);


                    if (shops.Load(ShopID))
                        _shop = shops.First;
                }

                return _shop;
            }
        }

        public RCPendingLodegmentSplits Splits
        {
            get
            {
                if (_splits == null)
                {
                    if (_connection == null)
                        _splits = new RCPendingLodegmentSplits();
                    else
                        _splits = new RCPendingLodegmentSplits(_connection);

                    // Splits are found by this transaction's shop, date and type link, not by a
                    // foreign key to its ID.
                    _splits.Load(ShopID, TransactionDate, TransactionTypeLinkID);
                }

                return _splits;
            }
        }
        #region Public Methods
        /// <summary>
        /// Call this before reading TransactionTypeLink, Shop or Splits, since each caches the
        /// collection built on the connection in place at first use.
        /// </summary>
        internal void AssignParallelConnection(Obtaza.Data.Core.OleDbServerConnection connection)
        {
            _connection = connection;
        }

        public override void Update()
        {
            // Codes are copied only on insert, so later changes to the shop or type link do not
            // rewrite stored transactions; Shop and TransactionTypeLink must both resolve here.
            if (this.RowState == System.Data.DataRowState.Added)
            {
                SageDepartment = ((Obtaza.PrideLia.PersistentObjects.PersistentSysShop)Shop).SageDepartment;

                // A shop-specific link, when present, overrides the type link's default nominal or
                // bank account.
                var shopLink = TransactionTypeLink.ShopLinks.FindInCollection(ShopID);

                if (TransactionTypeLink.TransactionType == TransactionTypeEnum.Sales)
                {
                    // The tax code always comes from the type link, even when a shop link supplies
                    // the nominal.
                    SageTaxCode = TransactionTypeLink.SageTaxCode;
                    
                    if (shopLink == null)
                    {
                        SageNominalCode = TransactionTypeLink.SageNominalCode;
                        SageNominalDescr = TransactionTypeLink.SageNominalDescr;
                    }
                    else
                    {
                        SageNominalCode = shopLink.SageNominalCode;
                        SageNominalDescr = shopLink.SageNominalDescr;
                    }
                }
                else
                {
                    // Transactions that are not sales get a bank account number and no nominal or
                    // tax code.
                    if (shopLink == null)
                        SageBankAccountNumber = TransactionTypeLink.BankAccountNumber;
                    else
                        SageBankAccountNumber = shopLink.BankAccountNumber;
                }
            }

            if (string.IsNullOrEmpty(LoginName))
                LoginName = SageApplication.SageUserName;

            base.Update();
        }

        public void ValidateSplitsAmount()
        {
            double splitsTotal = 0;
            foreach (var item in Splits)
            {
                splitsTotal += item.ReceiptValue;
            }

            // A zero total is accepted, so a transaction with no splits passes. Otherwise the
            // rounded gap must be at most 0.01: splits of 60 and 39.99 against 100 pass, while 60
            // and 39.98 leave 0.02 and throw.
            if (splitsTotal != 0 && Math.Abs(Math.Round(splitsTotal - ReceiptValue, 2)) > 0.01)
                throw new Exception(string.Format("The total amount of the splits [{0}] does not match with the Lodgement value [{1}]", splitsTotal.ToString("N2"), ReceiptValue.ToString("N2")));
        }

        public void UpdateSplits()
        {
            UpdateSplits(false);
        }

        public void UpdateSplits(bool isDTSImport)
        {
            try
            {
                // With a parallel connection the caller owns the transaction, so no begin, commit
                // or rollback happens here.
                if (_connection == null)
                    SageApplication.DataServer.BeginTransaction();

                // DTS imports skip the total check, so imported splits are saved even when they do
                // not add up.
                if (!isDTSImport)
                    ValidateSplitsAmount();

                foreach (RCPendingLodegmentSplit lodgmentSplit in Splits)
                {
                    // A zero-value split is removed by its ID instead of being saved.
                    if (lodgmentSplit.ReceiptValue == 0)
                    {
                        Splits.Delete(lodgmentSplit.PendingLodgementSplitID);
                        continue;
                    }

                    // Splits added by hand are flagged as edited with the current user; imported
                    // ones are not.
                    if (lodgmentSplit.IsNewrecord && !isDTSImport)
                    {
                        lodgmentSplit.IsValueModified = true;
                        lodgmentSplit.ModifiedBy = SageApplication.SageUserName;
                    }

                    // Copying the parent's key makes the saved split match the query that Splits
                    // uses to reload it.
                    lodgmentSplit.ShopID = ShopID;
                    lodgmentSplit.TransactionDate = TransactionDate;
                    lodgmentSplit.TransactionTypeLinkID = TransactionTypeLinkID;
                    lodgmentSplit.Update();
                }

                if (_connection == null)
                    SageApplication.DataServer.Commit();
            }
            catch (Exception)
            {

                foreach (RCPendingLodegmentSplit lodgmentSplit in Splits)
                {
                        // Splits never read from the database go back to Added, so a retry inserts
                        // them again after the rollback.
                        if (lodgmentSplit.IsNewrecord)
                            lodgmentSplit.RowState = System.Data.DataRowState.Added;
                }

                if (_connection == null)
                    SageApplication.DataServer.Rollback();

                // A bare throw keeps the original exception and stack trace for the caller.
                throw;
            }
        }
        #endregion

        protected override void Populate(System.Data.OleDb.OleDbDataReader reader)
        {
            // All three caches are cleared so the links reload for the newly read row's keys.
            _tranTypeLink = null;
            _shop = null;
            _splits = null;

            base.Populate(reader);
        }
    }
}
