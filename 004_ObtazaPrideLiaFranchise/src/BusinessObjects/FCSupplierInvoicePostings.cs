/*
 * Holds the posting records of one supplier invoice, newest document date first. New items are
 * marked as added rows, and HasErrors reports whether any posting has a recorded error.
 */
using System;
using System.Data;

using Obtaza.PrideLia;
using Obtaza.PrideLia.Franchise.PersistentObjects;

using SageL50Shell.Core;

namespace Obtaza.PrideLia.Franchise.BusinessObjects
{
    /// <summary>
    /// Posting collection bound to the shared Component.DataServer connection.
    /// </summary>
    public class FCSupplierInvoicePostings : PersistentFCSupplierInvoicePostingCollection<FCSupplierInvoicePosting>
    {
        public FCSupplierInvoicePostings()
            : base(Component.DataServer)
        {
        }

        /// <summary>
        /// Items created through the binding list are flagged Added so they are treated as new
        /// rows.
        /// </summary>
        protected override object AddNewCore()
        {
            FCSupplierInvoicePosting newCollectionItem = (FCSupplierInvoicePosting)base.AddNewCore();
            newCollectionItem.RowState = DataRowState.Added;
            return newCollectionItem;
        }

        #region object properties
        /// <summary>
        /// Stops at the first posting with an error; an empty collection reports false.
        /// </summary>
        public Boolean HasErrors
        {
            get
            {
                foreach (FCSupplierInvoicePosting posting in this)
                {
                    if (posting.HasPostingErrors) { return true; }
                }
                return false;
            }
        }
        #endregion 

        #region object public methods
        /// <summary>
        /// Loads the postings for one invoice. The ID is formatted straight into the SQL, and the
        /// result is the base Load result.
        /// </summary>
        public Boolean LoadBySupplierInvoice(Int32 supplierInvoiceID)
        {
            // Sorts by DocumentDate newest first, then by DocumentTypeID ascending for postings on
            // the same date.
            String dataFilter = "select * from {0} where {1}={2} order by {3} desc, {4}";
            dataFilter = String.Format(dataFilter
                                      , "[FCSupplierInvoicePosting]"
                                      , "SupplierInvoiceID", supplierInvoiceID
                                      , "DocumentDate"
                                      , "DocumentTypeID");

            return base.Load(base.PrepareTextCommand(dataFilter));
        }
        #endregion 
    }
}
