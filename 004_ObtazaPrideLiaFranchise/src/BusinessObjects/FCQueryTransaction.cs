/*
 * Wraps one stored query against a supplier invoice, where a query is raised by a shop about one
 * invoice or credit document, and exposes it to the UI with data pulled from related records. The
 * supplier invoice, the shop, the matching document and the query lines are each loaded on first
 * access and then cached in private fields. Display properties read through those cached objects
 * and fall back to empty strings, DateTime.MinValue or a blank icon when a related record is
 * missing. Status comes from the IsLogged and IsClosed flags. Every save goes through Update,
 * which runs ValidateForUpdate first.
 */
using System;
using System.Drawing;

using Obtaza.PrideLia.Franchise.PersistentObjects;
using Obtaza.PrideLia.BusinessObjects;
using Obtaza.PrideLia.PersistentObjects;
using Obtaza.PrideLia.Resources;

using SageL50Shell.Core;

namespace Obtaza.PrideLia.Franchise.BusinessObjects
{
    /// <summary>
    /// Adds UI-facing columns and lazy-loaded related objects on top of the persisted query
    /// transaction row.
    /// </summary>
    public class FCQueryTransaction : PersistentFCQueryTransaction
    {
        #region data fields
        public const string FIELD_ShopFullName = "ShopFullName";
        public const string FIELD_SupplierInvoiceDocumentNumber = "SupplierInvoiceDocumentNumber";
        public const string FIELD_SupplierInvoiceDocumentDate = "SupplierInvoiceDocumentDate";
        public const string FIELD_SupplierInvoiceFileName = "SupplierInvoiceFileName";
        public const string FIELD_SupplierInvoiceIcon = "SupplierInvoiceIcon";
        public const string FIELD_QueryIcon = "QueryIcon";
        public const string FIELD_SupplierInvoicePostedStatus = "SupplierInvoicePostedStatus";
        public const string FIELD_DocumentType = "DocumentType";
        #endregion 

        #region object variables
        /// <summary>
        /// Each of these caches stays null until its property is first read and is not reset
        /// afterwards, so changing ShopID or SupplierInvoiceID after a read leaves the stale object
        /// in place.
        /// </summary>
        private FCSupplierInvoice _supplierInvoice;
        private IDocument _document;
        private FCQueryTransactionLines _lines;
        private SysShop _shop;
        #endregion 

        #region object properties
        /// <summary>
        /// A query is pending only while it is neither logged nor closed;
        /// FCQueryTransactions.PendingCount uses the same test.
        /// </summary>
        public Boolean IsPending
        {
            get { return !this.IsLogged && !this.IsClosed; }
        }
        /// <summary>
        /// The fetch can return null, so the getter tries again on each access until a record is
        /// found; the SupplierInvoice* properties below rely on that null check.
        /// </summary>
        public FCSupplierInvoice SupplierInvoice
        {
            get
            {
                if (_supplierInvoice == null)
                {
                    _supplierInvoice = FCSupplierInvoices.Fetch(this.SupplierInvoiceID);
                }
                return _supplierInvoice;
            }
        }
        public String SupplierInvoiceDocumentNumber
        {
            get
            {
                if (this.SupplierInvoice == null) { return String.Empty; }
                return this.SupplierInvoice.DocumentNumber;
            }
        }
        public DateTime SupplierInvoiceDocumentDate
        {
            get
            {
                if (this.SupplierInvoice == null) { return DateTime.MinValue; }
                return this.SupplierInvoice.DocumentDate;
            }
        }
        public String SupplierInvoiceFileName
        {
            get
            {
                if (this.SupplierInvoice == null) { return String.Empty; }
                return this.SupplierInvoice.FileName;
            }
        }
        public Image SupplierInvoiceIcon
        {
            get
            {
                if (this.SupplierInvoice == null) { return Icons.BlankIcon.ToBitmap(); }
                return this.SupplierInvoice.Icon;
            }
        }
        public Image SupplierInvoiceQueryIcon
        {
            get
            {
                if (this.SupplierInvoice == null) { return Icons.BlankIcon.ToBitmap(); }
                return this.SupplierInvoice.QueryIcon;
            }
        }
        public String SupplierInvoicePostedStatus
        {
            get
            {
                if (this.SupplierInvoice == null) { return String.Empty; }
                return this.SupplierInvoice.PostedStatus.ToString();
            }
        }
        /// <summary>
        /// Resolved lazily by GetDocument; the setter lets a caller supply a document that has
        /// already been loaded and skip the database lookup.
        /// </summary>
        public IDocument Document
        {
            get
            {
                if (_document == null)
                {
                    _document = this.GetDocument();
                }
                return _document;
            }
            set { _document = value; }
        }
        public DocumentTypeEnum DocumentType
        {
            get { return (DocumentTypeEnum)this.DocumentTypeID; }
        }
        /// <summary>
        /// Lines for this query, loaded once by QueryTransactionID in LineNumber order. Lines added
        /// later stay in this cache and are saved by FCQueryTransactions.SaveCollections.
        /// </summary>
        public FCQueryTransactionLines Lines
        {
            get
            {
                if (_lines == null)
                {
                    _lines = new FCQueryTransactionLines();
                    _lines.LoadByQueryTransaction(this.QueryTransactionID);
                }
                return _lines;
            }
        }
        /// <summary>
        /// Shop record for ShopID, fetched once and cached, and retried while the fetch returns
        /// null.
        /// </summary>
        public SysShop Shop
        {
            get
            {
                if (_shop == null)
                {
                    _shop = SysShops.Fetch(this.ShopID);
                }
                return _shop;
            }
        }
        public String ShopFullName
        {
            get
            {
                if (this.Shop == null) { return String.Empty; }
                return this.Shop.ShopFullName;
            }
        }
        /// <summary>
        /// The cast to PersistentSysShop is needed to reach ShopCode.
        /// FCSupplierInvoice.GetQuerySummaryString uses this value to list the shops involved.
        /// </summary>
        public String ShopCode
        {
            get
            {
                if (this.Shop == null) { return String.Empty; }
                return ((PersistentSysShop)this.Shop).ShopCode;
            }
        }
        /// <summary>
        /// Closed is checked before logged, so a query that is both shows the check mark. Only a
        /// query that is neither shows the exclamation mark.
        /// </summary>
        public Image QueryIcon
        {
            get
            {
                if (this.IsClosed) { return Icons.Symbol_Check.ToBitmap(); }
                if (this.IsLogged) { return Icons.QueryLogged.ToBitmap(); }
                return Icons.Symbol_Exclamation.ToBitmap();
            }
        }
        #endregion

        #region object private methods
        /// <summary>
        /// Finds the invoice or credit document this query refers to, matching on shop, supplier
        /// invoice, supplier code, document type and document number. Pending documents are
        /// searched first and posted ones second. It returns null when neither table has a match.
        /// </summary>
        private IDocument GetDocument()
        {
            // Single quotes in the text values are doubled so that a code such as O'Neil stays
            // inside its quoted SQL literal. A null code or number is compared as an empty string.
            String dataFilter = "where {0}={1} and {2}={3} and {4}='{5}' and {6}={7} and {8}='{9}'";
            dataFilter = String.Format(dataFilter
                                      , FCQueryTransaction.FIELD_SHOPID, this.ShopID
                                      , FCQueryTransaction.FIELD_SUPPLIERINVOICEID, this.SupplierInvoiceID
                                      , FCQueryTransaction.FIELD_SUPPLIERCODE, (this.SupplierCode ?? String.Empty).Replace("'", "''")
                                      , FCQueryTransaction.FIELD_DOCUMENTTYPEID, this.DocumentTypeID
                                      , FCQueryTransaction.FIELD_DOCUMENTNUMBER, (this.DocumentNumber ?? String.Empty).Replace("'", "''"));
            // The same filter is reused against both tables by substituting only the table name.
            String loadText = "select * from {0} {1}";

            //load credits
            System.Data.OleDb.OleDbCommand loadFC = Obtaza.PrideLia.ComponentManager.PrepareSPCommand(String.Format(loadText, "[FCPendInvoiceCredit]", dataFilter));
            FCPendInvoiceCredits pendDocs = new FCPendInvoiceCredits();
            if (pendDocs.Load(loadFC))
            {
                return pendDocs.First;
            }
            //else
            loadFC = Obtaza.PrideLia.ComponentManager.PrepareSPCommand(String.Format(loadText, "[FCPostInvoiceCredit]", dataFilter));
            // Reached only when the pending table has no match, which covers documents that have
            // already been posted.
            FCPostInvoiceCredits posteDocs = new FCPostInvoiceCredits();
            if (posteDocs.Load(loadFC))
            {
                return posteDocs.First;
            }

            return null;
        }
        #endregion

        #region object public methods
        /// <summary>
        /// Stamps the closing user, time and reason, then saves. Because Update runs
        /// ValidateForUpdate, the call still throws if QueryNotes is empty, and in that case the
        /// closing fields are already set on the object in memory.
        /// </summary>
        public void CloseQuery(String closeReason)
        {
            if (String.IsNullOrEmpty(closeReason))
            {
                throw new Exception("You must provide a reason to close the Customer Service Request");
            }

            // The closing user is the current Sage session user, not LoginName, which keeps the
            // user who first logged the query.
            this.ClosedBy = Component.SageApplication.SageUserName;
            this.ClosedDate = DateTime.Now;
            this.ClosedNotes = closeReason;
            this.IsClosed = true;
            this.Update();
        }
        /// <summary>
        /// Prepares the row for saving. LoginName and RecordTimeStamp are stamped only on the first
        /// save, when LoginName is still empty. Notes are required, and overlong notes are cut down
        /// rather than rejected.
        /// </summary>
        public void ValidateForUpdate()
        {
            if (String.IsNullOrEmpty(this.LoginName))
            {
                this.LoginName = Component.SageApplication.SageUserName;
                this.RecordTimeStamp = DateTime.Now;
            }

            if (String.IsNullOrEmpty(this.QueryNotes))
            {
                throw new Exception("Please specify some Customer Service Request Additional Notes");
            }
            // Truncation is to the column's MaxLength; for example, with a limit of 255, a
            // 300-character note keeps its first 255 characters.
            if (this.QueryNotes.Length > base._queryNotes.MaxLength)
            {
                this.QueryNotes = this.QueryNotes.Substring(0, base._queryNotes.MaxLength);
            }
        }
        /// <summary>
        /// Every save path, including CloseQuery and SaveCollections, validates here before the
        /// base class writes the row.
        /// </summary>
        public override void Update()
        {
            this.ValidateForUpdate();
            base.Update();
        }
        #endregion 
    }
}
