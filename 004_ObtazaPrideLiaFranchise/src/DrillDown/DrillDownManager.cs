/*
 * Answers drill-down requests by way of one shared DrillDownQueryEngine. Each overload that takes
 * filters ends in the six-argument GetDrillDown, which writes the supplier invoice ID, date range,
 * document type, document number and posted filter onto that engine and then runs its query. The
 * engine is one lazily created static instance, so one call's filters remain on it until the next
 * call overwrites them. The empty-table and document overloads instead call a static method of the
 * engine type directly.
 */
using System;
using Obtaza.PrideLia.Franchise.BusinessObjects;
using System.Data;

namespace Obtaza.PrideLia.Franchise.DrillDown
{
    public class DrillDownManager
    {
        #region private

        /// <summary>
        /// Created on first read of QueryEngine and kept for the life of the process; every filter
        /// overload shares this one instance.
        /// </summary>
        private static DrillDownQueryEngine _queryEngine;

        #endregion

        #region Properties

        public static DrillDownQueryEngine QueryEngine
        {
            get
            {
                if (_queryEngine == null)
                {
                    _queryEngine = new DrillDownQueryEngine();
                }
                return _queryEngine;
            }
        }

        #endregion

        #region static Methods

        /// <summary>
        /// Passes null as the document; the columns of the result come from GetDocumentDrillDown.
        /// </summary>
        public static DataTable GetEmptyDrillDownTable()
        {
            return DrillDownQueryEngine.GetDocumentDrillDown(null);
        }

        /// <summary>
        /// Static call on the engine type; it does not touch the shared instance or its filter
        /// properties.
        /// </summary>
        public static DataTable GetDrillDown(IDocument document)
        {
            return DrillDownQueryEngine.GetDocumentDrillDown(document);
        }


        /// <summary>
        /// The invoice's posted status chooses the filter: Pending gives PendingOnly, Posted gives
        /// PostedOnly and any other status gives AllTransactions. The date range is the widest
        /// possible and no document number is set.
        /// </summary>
        public static DataTable GetDrillDown(FCSupplierInvoice invoice, DocumentTypeFilterEnmu docTypeFilter)
        {
            if (invoice.PostedStatus == DocumentPostedStatusEnum.Pending)
            {
                return GetDrillDown(invoice.SupplierInvoiceID, PostedFilterEnum.PendingOnly, docTypeFilter);
            }
            else if (invoice.PostedStatus == DocumentPostedStatusEnum.Posted)
            {
                return GetDrillDown(invoice.SupplierInvoiceID, PostedFilterEnum.PostedOnly, docTypeFilter);
            }
            else
            {
                return GetDrillDown(invoice.SupplierInvoiceID, PostedFilterEnum.AllTransactions, docTypeFilter);
            }
        }

        /// <summary>
        /// Both branches pass PendingOnly; the posting's type only chooses between invoices for
        /// Invoice and credit notes for any other type.
        /// </summary>
        public static DataTable GetDrillDown(FCSupplierInvoicePosting posting, DateTime dateFrom, DateTime dateTo, string docNumber)
        {
            if (posting.DocumentType == DocumentTypeEnum.Invoice)
            {
                return GetDrillDown(posting.SupplierInvoiceID, PostedFilterEnum.PendingOnly, DocumentTypeFilterEnmu.InvoiceOnly, dateFrom, dateTo, docNumber);
            }
            else
            {
                return GetDrillDown(posting.SupplierInvoiceID, PostedFilterEnum.PendingOnly, DocumentTypeFilterEnmu.CreditNoteOnly, dateFrom, dateTo, docNumber);
            }
        }

        public static DataTable GetDrillDown(PostedFilterEnum postedFilter, DateTime dateFrom, DateTime dateTo, string docNumber)
        {
            return GetDrillDown(0, postedFilter, DocumentTypeFilterEnmu.AllTransactions, dateFrom, dateTo, docNumber);
        }


        /// <summary>
        /// Uses DateTime.MinValue to MaxValue, all document types and an empty document number.
        /// </summary>
        public static DataTable GetDrillDown(int supplierInvoiceID, PostedFilterEnum postedFilter)
        {
            return GetDrillDown(supplierInvoiceID, postedFilter, DocumentTypeFilterEnmu.AllTransactions, DateTime.MinValue, DateTime.MaxValue, string.Empty);
        }

        public static DataTable GetDrillDown(int supplierInvoiceID, PostedFilterEnum postedFilter, DocumentTypeFilterEnmu docTypeFilter)
        {
            return GetDrillDown(supplierInvoiceID, postedFilter, docTypeFilter, DateTime.MinValue, DateTime.MaxValue, string.Empty);
        }

        /// <summary>
        /// Every filter is assigned before ExecuteQuery, so no value from an earlier call stays on
        /// the shared engine.
        /// </summary>
        public static DataTable GetDrillDown(int supplierInvoiceID, PostedFilterEnum postedFilter, DocumentTypeFilterEnmu docTypeFilter, DateTime dateFrom, DateTime dateTo, string docNumber)
        {
            QueryEngine.SupplierInvoiceID = supplierInvoiceID;
            QueryEngine.DateFrom = dateFrom;
            QueryEngine.DateTo = dateTo;
            QueryEngine.DocumentTypeFilter = docTypeFilter;
            QueryEngine.DocumentNumber = docNumber;
            QueryEngine.PostedFilter = postedFilter;
            return QueryEngine.ExecuteQuery();
        }

        #endregion
    }
}
