/*
 * Wraps one posted invoice or credit header and loads its related records on first use: the
 * supplier invoice, the shop, the lines, the drill-down table and the logged queries. Each one
 * stays in its field after the first load. Populate drops the shop, supplier invoice, lines and
 * queries so they reload for new row data, and RefreshQueryInfo drops the queries. Posted
 * documents report no error, a fixed Sage icon and IsPosted true.
 */
using System;
using System.Linq;
using Obtaza.PrideLia.Franchise.PersistentObjects;
using System.Drawing;
using Obtaza.PrideLia.Franchise.DrillDown;
using Obtaza.PrideLia.Resources;
using System.Data;

namespace Obtaza.PrideLia.Franchise.BusinessObjects
{
    /// <summary>
    /// Represents posted credit notes and invoices. It inherit from
    /// PersistentFCPostInvoiceCredit, which provides the standard
    /// persistence operations.
    /// </summary>
    public class FCPostInvoiceCredit : PersistentFCPostInvoiceCredit, IDocument
    {
        #region Fields
        
        /// <summary>
        /// The spare flag is held only in _spareBit1 on this object.
        /// </summary>
        public const string FIELD_SpareBit1 = "SpareBit1";
        private bool _spareBit1;

        private FCSupplierInvoice _supplierInvoice;
        private Obtaza.PrideLia.BusinessObjects.SysShop _shop;
        private FCPostInvoiceCreditLines _lines;
        private DataTable _drillDown;
        private FCQueryTransactions _queryTransactions;

        #endregion Fields

        #region Properties

        public bool SpareBit1
        {
            get { return _spareBit1; }
            set { _spareBit1 = value; }
        }

        /// <summary>
        /// Every object of this class stands for a posted document, so this value is fixed at true.
        /// </summary>
        public bool IsPosted 
        { 
            get { return true; }
        }
        
        public Image Icon 
        {
            get { return Icons.Sage.ToBitmap(); }
        }

        /// <summary>
        /// Always false for a posted document; ErrorMessage likewise always reads empty and ignores
        /// assignments.
        /// </summary>
        public bool HasError 
        { 
            get 
            {  
                return false; 
            }
        }

        public string ErrorMessage 
        {
            get
            {
                return string.Empty;
            }
            set
            {
                // do nothing
            }
        }

        /// <summary>
        /// Maps the stored numeric type ID to the enum and back. Convert.ToInt16 throws
        /// OverflowException for an enum value outside the Int16 range.
        /// </summary>
        public DocumentTypeEnum DocumentType
        {
            get
            {
                return (DocumentTypeEnum)DocumentTypeID;
            }
            set
            {
                DocumentTypeID = Convert.ToInt16(value);
            }
        }

        /// <summary>
        /// Returns the total gross value of the document(sum of net and tax)
        /// </summary>
        public double TotalGrossValue
        {
            // Net 100 with tax 20 gives 120.
            get
            {
                // Calculate the total gross amount
                double totalGrossAmount = this.TotalNetValue + this.TotalTaxValue;
                return totalGrossAmount;
            }
        }

        public FCSupplierInvoice SupplierInvoice
        {
            get
            {
                // Loaded once by SupplierInvoiceID. When no row is found the field stays null, so
                // the next read queries again.
                if (_supplierInvoice == null)
                {
                    FCSupplierInvoices _supplierInvoices = new FCSupplierInvoices();
                    if (_supplierInvoices.Load(SupplierInvoiceID))
                        _supplierInvoice = _supplierInvoices.First;
                }
                return _supplierInvoice;
            }
        }

        public string SupplierInvoiceNumber
        {
            get
            {
                // Returns an empty string when no supplier invoice is found for SupplierInvoiceID.
                if (SupplierInvoice == null)
                    return string.Empty;

                return SupplierInvoice.DocumentNumber;
            }
        }

        public 
            Obtaza.PrideLia.BusinessObjects.SysShop 
            Shop
        {
            get
            {
                // Follows the same lazy pattern as SupplierInvoice, keyed on ShopID; a missing
                // shop leaves the field null and is looked up again on the next read.
                if (_shop == null)
                {
                    Obtaza.PrideLia.BusinessObjects.SysShops _shops = new 
                        Obtaza.PrideLia.BusinessObjects.SysShops();
                    if (_shops.Load(ShopID))
                        _shop = _shops.First;
                }
                return _shop;
            }
        }

        public string ShopCode
        {
            get
            {
                if (this.Shop == null)
                    return string.Empty;

                return this.Shop.ShopCode;
            }
        }

        public string ShopDescription
        {
            get
            {
                if (this.Shop == null)
                    return string.Empty;

                // For example, shop code S01 with name North gives "[S01] North".
                return string.Format("[{0}] {1}", Shop.ShopCode, Shop.ShopName);
            }
        }

        /// <summary>
        /// Represents the collection of FCPostInvoiceCreditLines
        /// </summary>
        public IDocumentLineCollection DocumentLines
        {
            get
            {
                // Lines are loaded once by this header's InvoiceCreditID and ordered by line
                // number.
                if (_lines == null)
                {
                    _lines = new FCPostInvoiceCreditLines();
                    _lines.LoadByInvoice(this.InvoiceCreditID);
                }
                return _lines;
            }
        }

        /// <summary>
        /// Represents the drilldown for document
        /// </summary>
        public DataTable DrillDown
        {
            get
            {
                // Built once through DrillDownManager for this document and kept for later reads.
                if (_drillDown == null)
                    _drillDown = DrillDownManager.GetDrillDown(this);
                return _drillDown;
            }
        }

        /// <summary>
        /// Query Icon
        /// </summary>
        public Image QueryIcon
        {
            get
            {
                // The checks run in order: no queries gives a blank icon, all closed a check mark,
                // all logged the logged icon, and anything else an exclamation mark. A set that is
                // both closed and logged shows the check mark, because closed is tested first.
                if (QueryTransactions.Count == 0)
                    return Icons.BlankIcon.ToBitmap();

                if (QueryTransactions.AreAllQueryClosed)
                    return Icons.Symbol_Check.ToBitmap();

                if (QueryTransactions.AreAllQueryLogged)
                    return Icons.QueryLogged.ToBitmap();

                return Icons.Symbol_Exclamation.ToBitmap();
            }
        }

        /// <summary>
        /// Represents a list of queries logged for this document
        /// </summary>
        public FCQueryTransactions QueryTransactions
        {
            get
            {
                if (_queryTransactions == null)
                {
                    _queryTransactions = new FCQueryTransactions();
                    // Queries are matched on shop, supplier invoice, supplier code, document type
                    // and document number together.
                    _queryTransactions.Load(ShopID, SupplierInvoiceID, SupplierCode, DocumentTypeID, DocumentNumber);
                }
                return _queryTransactions;
            }
        }

        #endregion Properties

        #region Constructor

        public FCPostInvoiceCredit()
            : base()
        {

        }

        #endregion Constructor

        #region Utility Methods

        /// <summary>
        /// Clears the header's query cache, then has each line clear its own cache and its cached
        /// copy of this header. Reading DocumentLines here loads the lines if they were not loaded
        /// yet.
        /// </summary>
        public void RefreshQueryInfo()
        {
            _queryTransactions = null;

            foreach (FCPostInvoiceCreditLine _line in DocumentLines)
                _line.RefreshQueryInfo();
        }

        #endregion Utility Methods
        
        /// <summary>
        /// Override this Sage 50 method to always reload the FCSupplierInvoice info from database
        /// </summary>
        protected override void Populate(System.Data.OleDb.OleDbDataReader reader)
        {
            // These caches belong to the previous row, so they are dropped before the base class
            // fills in the new field values; each one reloads on its next access.
            _shop = null;
            _supplierInvoice = null;
            _lines = null;
            _queryTransactions = null;
            base.Populate(reader);
        }
    }
}
