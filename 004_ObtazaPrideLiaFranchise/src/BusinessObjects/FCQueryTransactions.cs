/*
 * Holds the query transactions for a supplier invoice or for a single document, and answers status
 * questions about all of them. The aggregate properties walk every item, and GetClosedReasons
 * joins closing notes into one string. SaveCollections writes each header and its lines inside one
 * database transaction and rolls everything back on the first exception. Fetch builds a throwaway
 * collection to return a single query.
 */
using System;
using System.Text;

using Obtaza.PrideLia;
using Obtaza.PrideLia.Franchise.PersistentObjects;

using SageL50Shell.Core;

namespace Obtaza.PrideLia.Franchise.BusinessObjects
{
    /// <summary>
    /// Query transaction collection bound to the shared Component.DataServer connection.
    /// </summary>
    public class FCQueryTransactions : PersistentFCQueryTransactionCollection<FCQueryTransaction>
    {
        #region constructors
        public FCQueryTransactions()
            : base(Component.DataServer)
        {
        }
        #endregion

        #region object methods
        /// <summary>
        /// New items are marked Added; FCSupplierInvoice.QueryIcon shows the edit icon for a new
        /// invoice row based on the same state.
        /// </summary>
        protected override object AddNewCore()
        {
            FCQueryTransaction newCollectionItem = (FCQueryTransaction)base.AddNewCore();
            newCollectionItem.RowState = System.Data.DataRowState.Added;
            return newCollectionItem;
        }
        #endregion 

        #region object properties
        /// <summary>
        /// AreAllQueryLogged and AreAllQueryClosed are true for an empty collection.
        /// FCSupplierInvoice therefore checks HasQueryInfo before it uses them.
        /// </summary>
        public Boolean AreAllQueryLogged
        {
            get
            {
                Boolean allLogged = true;
                foreach (FCQueryTransaction queryTransaction in this)
                {
                    if (!queryTransaction.IsLogged) { allLogged = false; }
                }
                return allLogged;
            }
        }
        public Boolean AreAllQueryClosed
        {
            get
            {
                Boolean allClosed = true;
                foreach (FCQueryTransaction queryTransaction in this)
                {
                    if (!queryTransaction.IsClosed) { allClosed = false; }
                }
                return allClosed;
            }
        }
        /// <summary>
        /// Counts queries that are neither logged nor closed, which is the same rule as
        /// FCQueryTransaction.IsPending.
        /// </summary>
        public Int32 PendingCount
        {
            get
            {
                Int32 count = 0;
                foreach (FCQueryTransaction queryTransaction in this)
                {
                    if (!queryTransaction.IsLogged && !queryTransaction.IsClosed) { count++; }
                }
                return count;
            }
        }
        #endregion 

        #region object public methods
        /// <summary>
        /// Loads every query raised against one supplier invoice, ordered by document number.
        /// </summary>
        public Boolean LoadBySupplierInvoice(Int64 supplierInvoiceID)
        {
            String dataFilter = "select * from {0} where {1}={2} order by {3}";
            dataFilter = String.Format(dataFilter
                                      , "[FCQueryTransaction]"
                                      , "SupplierInvoiceID", supplierInvoiceID
                                      , "DocumentNumber");

            return base.Load(base.PrepareTextCommand(dataFilter));
        }
        /// <summary>
        /// Loads the queries for one document, using the same five keys that
        /// FCQueryTransaction.GetDocument uses to find that document, oldest RecordTimeStamp first.
        /// Quotes in the text keys are doubled, and a null key is matched as an empty string.
        /// </summary>
        public Boolean Load(Int32 shopID,
                            Int32 supplierInvoiceID,
                            String supplierCode,
                            Int32 documentTypeID,
                            String documentNumber)
        {
            String dataFilter = "select * from {0} where {1}={2} and {3}={4} and {5}='{6}' and {7}={8} and {9}='{10}' order by {11}";
            dataFilter = String.Format(dataFilter, 
                                       "[FCQueryTransaction]",
                                       "ShopID", shopID,
                                       "SupplierInvoiceID", supplierInvoiceID,
                                       "SupplierCode", (supplierCode ?? String.Empty).Replace("'", "''"),
                                       "DocumentTypeID", documentTypeID,
                                       "DocumentNumber", (documentNumber ?? String.Empty).Replace("'", "''"),
                                       "RecordTimeStamp");

            return base.Load(base.PrepareTextCommand(dataFilter));
        }
        /// <summary>
        /// Returns the first row loaded for the ID, or null when the base Load reports failure.
        /// </summary>
        public static FCQueryTransaction Fetch(Int32 fcQueryTransactionID)
        {
            FCQueryTransactions queryTransactions = new FCQueryTransactions();
            if (queryTransactions.Load(fcQueryTransactionID))
            {
                return queryTransactions.First; 
            }
            return null;
        }
        /// <summary>
        /// Joins each query's document number and closing notes, including open queries whose notes
        /// are empty. For example, documents 100 and 200 give "[Doc: 100]: damaged, [Doc: 200]:
        /// short". An empty collection gives an empty string.
        /// </summary>
        public String GetClosedReasons()
        {
            StringBuilder closedReasons = new StringBuilder();

            foreach (FCQueryTransaction queryTransaction in this)
            {
                if (closedReasons.Length == 0)
                {
                    closedReasons.Append(String.Format("[Doc: {0}]: {1}", queryTransaction.DocumentNumber, queryTransaction.ClosedNotes));
                }
                else
                {
                    closedReasons.Append(String.Format(", [Doc: {0}]: {1}", queryTransaction.DocumentNumber, queryTransaction.ClosedNotes));
                }
            }

            // Trim only removes leading and trailing whitespace, such as spaces at the end of the
            // last query's notes.
            return closedReasons.ToString().Trim();
        }

        /// <summary>
        /// Saves all headers and their lines as one unit: any exception rolls back the whole
        /// database transaction and is rethrown unchanged.
        /// </summary>
        public void SaveCollections()
        {
            try
            {
                Component.DataServer.BeginTransaction();
                foreach (FCQueryTransaction transaction in this)
                {
                    // LoginName and RecordTimeStamp are overwritten on every save here. That means
                    // ValidateForUpdate never has to fill them itself on this path.
                    transaction.LoginName = Component.SageApplication.SageUserName;
                    transaction.RecordTimeStamp = DateTime.Now;
                    transaction.Update();
                    foreach (FCQueryTransactionLine line in transaction.Lines)
                    {
                        // The ID is copied after the header's Update, so each line carries the
                        // header's ID as it stands after the header is saved.
                        line.QueryTransactionID = transaction.QueryTransactionID;
                        line.Update();
                    }
                }
                Component.DataServer.Commit();
            }
            catch (Exception)
            {
                // Rolling back here undoes the header and line writes that succeeded before the
                // failure.
                Component.DataServer.Rollback();
                throw; 
            }
        }
        #endregion 
    }
}
