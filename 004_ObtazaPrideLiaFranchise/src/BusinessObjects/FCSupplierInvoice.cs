/*
 * Wraps a supplier invoice and gives the UI its posting status, its pending and posted credit
 * documents, the queries raised against it, and drill-down tables. Most related data is loaded
 * lazily on first read and cached in private fields. Populate and RefreshQueryInfo clear different
 * subsets of these caches. UpdateFull saves an unposted invoice and all its pending documents in
 * one database transaction and records error messages on the invoice and on each failing child.
 * GetQuerySummaryString condenses the attached queries into one line of text.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Text;
using System.Data;

using Obtaza.PrideLia;
using Obtaza.PrideLia.Resources;
using Obtaza.PrideLia.Franchise.PersistentObjects;
using Obtaza.PrideLia.Franchise.DrillDown;

using SageL50Shell.Core;

namespace Obtaza.PrideLia.Franchise.BusinessObjects
{
    /// <summary>
    /// Supplier invoice with derived status, document, query and drill-down views over the
    /// persisted invoice row.
    /// </summary>
    public class FCSupplierInvoice : PersistentFCSupplierInvoice
    {
        #region data fields
        public const String FIELD_Icon = "Icon";
        public const String FIELD_QueryIcon = "QueryIcon";
        public const String FIELD_ErrorMessage = "ErrorMessage";
        public const String FIELD_TotalGrossValue = "TotalGrossValue";
        public const String FIELD_PendingAmount = "PendingAmount";
        public const String FIELD_PostedAmount = "PostedAmount";
        #endregion 

        #region object variables
        /// <summary>
        /// Set by UpdateFull when a save fails; HasError reads it together with the errors on each
        /// document.
        /// </summary>
        private String _errorMessage;

        private FCSupplierInvoicePostings _postings;
        /// <summary>
        /// The amounts are cached once per object; neither Populate nor RefreshQueryInfo clears
        /// them.
        /// </summary>
        private Nullable<Double> _pendingAmount;
        private Nullable<Double> _postedAmount;
        private FCPendInvoiceCredits _pendDocuments;
        private FCPostInvoiceCredits _postedDocs;
        /// <summary>
        /// Merged posted-plus-pending list used by Documents for partially posted invoices; only
        /// RefreshQueryInfo resets it.
        /// </summary>
        private DocumentCollection _allDocs;
        private DataTable _documentDrillDown;
        private DataTable _invoiceDrillDown;
        private DataTable _creditDrillDown;
        private FCQueryTransactions _queryTransactions;
        #endregion 

        #region object properties
        /// <summary>
        /// True if the invoice has its own error message or any document in Documents has one. It
        /// stops at the first document with an error.
        /// </summary>
        public Boolean HasError
        {
            get
            {
                if (!String.IsNullOrEmpty(this.ErrorMessage)) { return true; }
                foreach (IDocument document in this.Documents)
                {
                    if (document.HasError) { return true; }
                }
                return false;
            }
        }
        public String ErrorMessage
        {
            get { return _errorMessage; }
            set { _errorMessage = value; }
        }
        /// <summary>
        /// For example, a net of 100 and tax of 20 give 120.
        /// </summary>
        public Double TotalGrossValue
        {
            get { return this.TotalNetValue + this.TotalTaxValue; }
        }
        /// <summary>
        /// Maps the posted status to an icon: blank for not posted and for unknown values,
        /// exclamation for partially posted, and the Sage icon for posted.
        /// </summary>
        public Image Icon
        {
            get
            {
                switch (this.PostedStatus)
                {
                    case DocumentPostedStatusEnum.NotPosted:
                        return Icons.BlankIcon.ToBitmap();
                    case DocumentPostedStatusEnum.PartiallyPosted:
                        return Icons.Symbol_Exclamation.ToBitmap();
                    case DocumentPostedStatusEnum.Posted:
                        return Icons.Sage.ToBitmap();
                    default:
                        return Icons.BlankIcon.ToBitmap();
                }
            }
        }
        /// <summary>
        /// The checks run in order. A new row always shows the edit icon, an invoice with no
        /// queries shows blank, then all closed shows a check, all logged shows the logged icon,
        /// and anything else shows the exclamation.
        /// </summary>
        public Image QueryIcon
        {
            get
            {
                if (this.RowState == DataRowState.Added) { return Icons.Edit.ToBitmap(); }

                if (!this.HasQueryInfo) { return Icons.BlankIcon.ToBitmap(); }
                if (this.IsQueryClosed) { return Icons.Symbol_Check.ToBitmap(); }
                if (this.IsQueryLogged) { return Icons.QueryLogged.ToBitmap(); }
                return Icons.Symbol_Exclamation.ToBitmap();
            }
        }
        /// <summary>
        /// Reading this loads QueryTransactions from the database on first use.
        /// </summary>
        public Boolean HasQueryInfo
        {
            get
            {
                return this.QueryTransactions.Count > 0;
            }
        }
        public Boolean IsQueryLogged
        {
            get
            {
                return this.QueryTransactions.AreAllQueryLogged;
            }
        }
        public Boolean IsQueryClosed
        {
            get
            {
                return this.QueryTransactions.AreAllQueryClosed;
            }
        }
        public FCSupplierInvoicePostings Postings
        {
            get
            {
                if (_postings == null)
                {
                    _postings = new FCSupplierInvoicePostings();
                    _postings.LoadBySupplierInvoice(this.SupplierInvoiceID);
                }
                return _postings;
            }
        }
        public DocumentPostedStatusEnum PostedStatus
        {
            get { return (DocumentPostedStatusEnum)this.PostedStatusID; }
            set { this.PostedStatusID = Convert.ToInt32(value); }
        }
        /// <summary>
        /// PendingAmount and PostedAmount each total one table by SupplierInvoiceID the first time
        /// they are read, and that value is reused afterwards.
        /// </summary>
        public Double PendingAmount
        {
            get
            {
                if (!_pendingAmount.HasValue)
                {
                    _pendingAmount = FCPendInvoiceCredits.GetTotalDocumentAmount(this.SupplierInvoiceID);
                }

                return _pendingAmount.Value;
            }
        }
        public Double PostedAmount
        {
            get
            {
                if (!_postedAmount.HasValue)
                {
                    _postedAmount = FCPostInvoiceCredits.GetTotalDocumentAmount(this.SupplierInvoiceID);
                }

                return _postedAmount.Value;
            }
        }
        public FCPendInvoiceCredits DocumentsPending
        {
            get
            {
                if (_pendDocuments == null)
                {
                    _pendDocuments = new FCPendInvoiceCredits();
                    _pendDocuments.LoadBySupplierInvoice(this.SupplierInvoiceID);
                }
                return _pendDocuments;
            }
        }
        public FCPostInvoiceCredits DocumentsPosted
        {
            get
            {
                if (_postedDocs == null)
                {
                    _postedDocs = new FCPostInvoiceCredits();
                    _postedDocs.LoadBySupplierInvoice(this.SupplierInvoiceID);
                }
                return _postedDocs;
            }
        }
        /// <summary>
        /// The source depends on the posted status: pending documents for not posted, posted
        /// documents for posted, and for partially posted or any other value a merged list with
        /// posted documents first and pending documents after them.
        /// </summary>
        public IDocumentCollection Documents
        {
            get
            {
                switch (this.PostedStatus)
                {
                    case DocumentPostedStatusEnum.NotPosted:
                        return this.DocumentsPending as IDocumentCollection;
                    case DocumentPostedStatusEnum.Posted:
                        return this.DocumentsPosted as IDocumentCollection;
                    // The merged list copies references from both collections once. A later reload
                    // of DocumentsPending through Populate does not refresh it; RefreshQueryInfo
                    // does.
                    case DocumentPostedStatusEnum.PartiallyPosted:
                    default:
                        //return all docs
                        if (_allDocs == null)
                        {
                            _allDocs = new DocumentCollection();

                            foreach (FCPostInvoiceCredit creditToDisplay in this.DocumentsPosted)
                            {
                                _allDocs.Add(creditToDisplay);
                            }

                            foreach (FCPendInvoiceCredit creditToDisplay in this.DocumentsPending)
                            {
                                _allDocs.Add(creditToDisplay);
                            }
                            
                        }
                        return _allDocs;
                }
            }
        }
        /// <summary>
        /// The three drill-down tables are built by DrillDownManager with different document
        /// filters and cached until Populate clears them.
        /// </summary>
        public DataTable DocumentDrillDown
        {
            get
            {
                if (_documentDrillDown == null)
                {
                    _documentDrillDown = DrillDownManager.GetDrillDown(this, DocumentTypeFilterEnmu.AllTransactions);
                }
                return _documentDrillDown;
            }
        }
        public DataTable InvoiceDrillDown
        {
            get
            {
                if (_invoiceDrillDown == null)
                {
                    _invoiceDrillDown = DrillDownManager.GetDrillDown(this, DocumentTypeFilterEnmu.InvoiceOnly);
                }
                return _invoiceDrillDown;
            }
        }
        public DataTable CreditDrillDown
        {
            get
            {
                if (_creditDrillDown == null)
                {
                    _creditDrillDown = DrillDownManager.GetDrillDown(this, DocumentTypeFilterEnmu.CreditNoteOnly);
                }
                return _creditDrillDown;
            }
        }
        /// <summary>
        /// Queries for this invoice in document-number order, cached until RefreshQueryInfo clears
        /// the field.
        /// </summary>
        public FCQueryTransactions QueryTransactions
        {
            get
            {
                if (_queryTransactions == null)
                {
                    _queryTransactions = new FCQueryTransactions();
                    _queryTransactions.LoadBySupplierInvoice(this.SupplierInvoiceID);
                }
                return _queryTransactions;
            }
        }
        #endregion 

        #region object public method
        /// <summary>
        /// Saves the invoice and then each pending document in one database transaction, and only
        /// for unposted invoices. Child failures are collected rather than stopping the loop, so
        /// each failing document gets its own ErrorMessage before the whole save is rolled back.
        /// </summary>
        public void UpdateFull()
        {
            if (this.PostedStatus != DocumentPostedStatusEnum.NotPosted)
            {
                throw new Exception("Method [UpdateFull] can be called for un-posted documents only!");
            }

            try
            {
                // Set by any failing child, so the remaining children are still attempted and
                // flagged before the single failure is raised.
                Boolean updateFailed = false;
                Component.DataServer.BeginTransaction();
                // The invoice is saved first so that its SupplierInvoiceID can be copied onto each
                // pending document before that document is written.
                this.Update();
                foreach (FCPendInvoiceCredit pendDoc in this.DocumentsPending)
                {
                    try
                    {
                        pendDoc.SupplierInvoiceID = this.SupplierInvoiceID;
                        pendDoc.UpdateFull(false);
                    }
                    catch (Exception childEx)
                    {
                        updateFailed = true;
                        pendDoc.ErrorMessage = childEx.Message;
                    }
                }
                // This exception is caught by the outer handler, so the invoice's ErrorMessage
                // ends up holding this summary message rather than a child's own message.
                if (updateFailed) { throw new Exception(String.Format(Properties.Resources.MsgError_ChildUpdateFailed, "Document")); }

                Component.DataServer.Commit();
            }
            catch (Exception ex)
            {
                // The rollback covers the invoice row and every child written so far; the message
                // is kept on the invoice for HasError and for display.
                Component.DataServer.Rollback();
                this.ErrorMessage = ex.Message;
                throw ex; 
            }
        }
        /// <summary>
        /// LoginName is filled from the Sage session user only when it is empty, so the original
        /// creator is kept on later saves.
        /// </summary>
        public override void Update()
        {
            if (String.IsNullOrEmpty(this.LoginName))
            {
                this.LoginName = Component.SageApplication.SageUserName;
            }

            base.Update();
        }
        /// <summary>
        /// Drops the drill-down tables and the pending documents so they are rebuilt from the
        /// reloaded row. Posted documents, the merged list, queries, postings and the amounts keep
        /// their cached values.
        /// </summary>
        protected override void Populate(System.Data.OleDb.OleDbDataReader reader)
        {
            //refresh drilldown
            _documentDrillDown = null;
            _invoiceDrillDown = null;
            _creditDrillDown = null;
            _pendDocuments = null;

            base.Populate(reader);
        }
        /// <summary>
        /// Forces queries and all document collections to reload on next access after queries or
        /// documents change. Drill-downs, postings and the amounts are left as they are.
        /// </summary>
        public void RefreshQueryInfo()
        {
            _queryTransactions = null;
            _allDocs = null; 
            _pendDocuments = null;
            _postedDocs = null;
        }

        /// <summary>
        /// Resets the SpareBit1 flag on every document in Documents and on each of its lines. Which
        /// documents are affected depends on PostedStatus.
        /// </summary>
        public void ClearSpareBit1Values()
        {
            foreach (IDocument doc in this.Documents)
            {
                doc.SpareBit1 = false;
                // The line collection is walked as plain objects and cast, so every item must
                // implement IDocumentLine.
                foreach (Object obj in doc.DocumentLines)
                {
                    ((IDocumentLine)obj).SpareBit1 = false;
                }
            }
        }

        /// <summary>
        /// Builds "Restaurant: shops - documents - query types". For example, two queries from shop
        /// A on documents 100 and 200 give "Restaurant: A - &lt;type&gt; 100, &lt;type&gt; 200 - "
        /// followed by the distinct line query types.
        /// </summary>
        public String GetQuerySummaryString()
        {
            // Shop codes and query types are kept distinct in the order first seen, while every
            // query adds its own document entry, duplicates included.
            List<String> shopCode = new List<String>();
            List<QueryTypeEnum> queryTypes = new List<QueryTypeEnum>();

            StringBuilder invoiceCreditNote = new StringBuilder();
            foreach (FCQueryTransaction queryTranaction in this.QueryTransactions)
            {
                if (invoiceCreditNote.Length == 0)
                {
                    invoiceCreditNote.Append(String.Format("{0} {1}", queryTranaction.DocumentType, queryTranaction.DocumentNumber));
                }
                else
                {
                    invoiceCreditNote.Append(String.Format(", {0} {1}", queryTranaction.DocumentType, queryTranaction.DocumentNumber));
                }
                if (!shopCode.Contains(queryTranaction.ShopCode))
                {
                    shopCode.Add(queryTranaction.ShopCode);
                }
                // Reading Lines loads each query's lines from the database on first access.
                foreach (FCQueryTransactionLine queryLine in queryTranaction.Lines)
                {
                    if (!queryTypes.Contains(queryLine.QueryType))
                    {
                        queryTypes.Add(queryLine.QueryType);
                    }
                }
            }

            StringBuilder queryReason = new StringBuilder();
            foreach (QueryTypeEnum queryType in queryTypes)
            {
                if (queryReason.Length == 0)
                {
                    queryReason.Append(queryType.ToString());
                }
                else
                {
                    queryReason.Append(String.Format(", {0}", queryType.ToString()));
                }
            }

            StringBuilder fcDefinition = new StringBuilder();
            foreach (String shop in shopCode)
            {
                if (fcDefinition.Length == 0)
                {
                    fcDefinition.Append(shop);
                }
                else
                {
                    fcDefinition.Append(String.Format(", {0}", shop));
                }
            }

            // With no queries, all three parts are empty and the result is "Restaurant:  -  - ".
            return String.Format("Restaurant: {0} - {1} - {2}", fcDefinition.ToString(), invoiceCreditNote.ToString(), queryReason.ToString());
        }
        #endregion 
    }
}
