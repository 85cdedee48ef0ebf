/*
 * Holds a pending supplier invoice or credit note header together with its lines, error text and
 * query status. Related objects (shop, supplier invoice, lines, drill-down table and query
 * transactions) are loaded on first access and cached in fields. RefreshRunTimeProperties clears
 * those caches, and Populate calls it so a reused object does not keep relations from an earlier
 * row. RefreshTotals rebuilds the header totals from the lines. UpdateFull saves the header and
 * then each line, optionally inside one DataServer transaction, and records failures on the lines
 * and the header.
 */
using System;
using System.Data;
using System.Data.OleDb;
using System.Collections.Generic;
using System.Drawing;

using Obtaza.CodeBase;
using Obtaza.PrideLia;
using Obtaza.PrideLia.BusinessObjects;
using Obtaza.PrideLia.PersistentObjects;
using Obtaza.PrideLia.Franchise;
using Obtaza.PrideLia.Franchise.PersistentObjects;
using Obtaza.PrideLia.Franchise.DrillDown;

using static SageL50Shell.Core.Component;

using Obtaza.PrideLia.Resources;

namespace Obtaza.PrideLia.Franchise.BusinessObjects
{
    public class FCPendInvoiceCredit : PersistentFCPendInvoiceCredit, IDocument
    {   
        /// <summary>
        /// String names of the computed properties declared in this class; each value matches its
        /// property name.
        /// </summary>
        public new const string FIELD_Icon = "Icon";
        public new const string FIELD_ErrorMessage = "ErrorMessage";
        public new const string FIELD_TotalGrossValue = "TotalGrossValue";
        public new const string FIELD_SupplierInvoiceNumber = "SupplierInvoiceNumber";
        public new const string FIELD_ShopDescription = "ShopDescription";
        public new const string FIELD_SpareBit1 = "SpareBit1";
        public new const string FIELD_QueryIcon = "QueryIcon";

        /// <summary>
        /// Per-instance caches and run-time state; none of these fields is read from or written to
        /// the persistent row by this class.
        /// </summary>
        private bool _spareBit1;
        private string _errorMessage;
        private SysShop _shop;
        private FCSupplierInvoice _supplierInvoice;
        private FCPendInvoiceCreditLines _lines;
        private DataTable _drillDown;
        private DocumentTaxRates _taxRates;
        private FCQueryTransactions _queryTransactions;
        private Dictionary<string, double> _importSummaryValues;

        public bool SpareBit1
        {
            get { return _spareBit1; }
            set { _spareBit1 = value; }
        }

        #region IDocument
        public bool IsPosted
        {
            // A pending document is never reported as posted.
            get { return false; }
        }
        public bool HasError
        {
            get
            {
                // True when the header has its own message or any line has one. Reading this loads
                // DocumentLines if they are not cached yet.
                if (!string.IsNullOrEmpty(ErrorMessage)) return true;
                foreach (IDocumentLine line in DocumentLines)
                {
                    if (line.HasError) return true;
                }
                return false;
            }
        }
        public string ErrorMessage
        {
            get { return _errorMessage; }
            set { _errorMessage = value; }
        }
        public Image Icon
        {
            get
            {
                if (string.IsNullOrEmpty(_errorMessage)) return Icons.BlankIcon.ToBitmap();
                else return Icons.Symbol_Error.ToBitmap();
            }
        }
        public DocumentTypeEnum DocumentType
        {
            get { return (DocumentTypeEnum)DocumentTypeID; }
            // Convert.ToInt16 turns the enum into its numeric value; a value outside the Int16
            // range raises an OverflowException.
            set { DocumentTypeID = Convert.ToInt16(value); }
        }
        public SysShop Shop
        {
            get
            {
                // If Load fails, _shop stays null and the lookup runs again on the next access.
                if (_shop == null)
                {
                    SysShops rtns = new SysShops();
                    if (rtns.Load(ShopID))
                        _shop = rtns.First;
                }
                return _shop;
            }
        }
        public FCSupplierInvoice SupplierInvoice
        {
            get
            {
                // Loaded by SupplierInvoiceID; a failed load leaves the cache null so it is
                // retried later.
                if (_supplierInvoice == null)
                {
                    FCSupplierInvoices rtns = new FCSupplierInvoices();
                    if (rtns.Load(SupplierInvoiceID))
                        _supplierInvoice = rtns.First;
                }
                return _supplierInvoice;
            }
        }
        public IDocumentLineCollection DocumentLines
        {
            get
            {
                if (_lines == null)
                {
                    _lines = new FCPendInvoiceCreditLines();
                    // Lines are loaded by this header's InvoiceCreditID and cached until
                    // RefreshRunTimeProperties or RefreshQueryInfo clears the field.
                    _lines.LoadByInvoice(InvoiceCreditID);
                }
                return _lines;
            }
        }
        public DataTable DrillDown
        {
            get
            {
                if (_drillDown == null)
                {
                    // Built once by DrillDownManager from this document and reused until the
                    // caches are refreshed.
                    _drillDown = DrillDownManager.GetDrillDown(this);
                }
                return _drillDown;
            }
        }
        #endregion
        
        #region IDocument Custom Fields
        /// <summary>
        /// Shop Code
        /// </summary>
        public string ShopCode
        {
            get
            {
                if (Shop == null) return string.Empty;
                else return Shop.ShopCode;
            }
        }
        /// <summary>
        /// Shop Code + Shop Name - Concatenated
        /// </summary>
        public string ShopDescription
        {
            get
            {
                if (Shop == null) return string.Empty;
                else return string.Format("[{0}] {1}", Shop.ShopCode, Shop.ShopName);
            }
        }
        /// <summary>
        /// Supplier Invoice Number
        /// </summary>
        public string SupplierInvoiceNumber
        {
            get
            {
                if (SupplierInvoice == null) return string.Empty;
                else return SupplierInvoice.DocumentNumber;
            }
        }
        /// <summary>
        /// Net + Tax
        /// </summary>
        public double TotalGrossValue
        {
            get
            {
                // For example, net 100.00 and tax 20.00 give 120.00. A credit note with net -50.00
                // and tax -10.00 gives -60.00.
                return TotalNetValue + TotalTaxValue;
            }
        }
        /// <summary>
        /// Tax Code Rate Collection
        /// </summary>
        internal DocumentTaxRates TaxRates
        {
            get
            {
                // Created empty on first use. RefreshRunTimeProperties does not reset it, so its
                // contents last for the life of the object.
                if (_taxRates == null)
                    _taxRates = new DocumentTaxRates();
                return _taxRates;
            }
        }
        public System.Drawing.Image QueryIcon
        {
            get
            {
                // Closed is tested before logged, so when every query is both closed and logged
                // the check icon wins. Any other mix shows the exclamation icon.
                if (QueryTransactions.Count == 0)
                    return Obtaza.PrideLia.Resources.Icons.BlankIcon.ToBitmap();
                else if (QueryTransactions.AreAllQueryClosed)
                    return Obtaza.PrideLia.Resources.Icons.Symbol_Check.ToBitmap();
                else if (QueryTransactions.AreAllQueryLogged)
                    return Obtaza.PrideLia.Resources.Icons.QueryLogged.ToBitmap();
                else
                    return Obtaza.PrideLia.Resources.Icons.Symbol_Exclamation.ToBitmap();
            }
        }
        #endregion

        #region Quries Logging
        public new FCQueryTransactions QueryTransactions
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
        #endregion

        #region ... Import Summary Values
        /// <summary>
        /// Import Summary item list. This is used to increment and save Import Summary 
        /// records.
        /// </summary>
        public Dictionary<string, double> ImportSummaryValues
        {
            get
            {
                if (_importSummaryValues == null)
                {
                    _importSummaryValues = new Dictionary<string, double>();
                }
                return _importSummaryValues;
            }
        }

        /// <summary>
        /// Using the collection key, this method retrieves the value for the 
        /// parameter key and adds the incremental value. If the key is new, the value 
        /// is added. 
        /// </summary>
        public double GetImportSummaryValue(string category, double value)
        {
            // Accumulates rather than just reading. For example, ("Net", 5) returns 5, then
            // ("Net", 3) returns 8, because the second call adds to the stored total.
            if (ImportSummaryValues.ContainsKey(category))
            {
                ImportSummaryValues[category] += value;
            }
            else
            {
                ImportSummaryValues.Add(category, value);
            }
            return ImportSummaryValues[category];
        }
        #endregion

        #region Methods
        public void RefreshRunTimeProperties()
        {
            // _taxRates and _importSummaryValues are left untouched, so tax rates and summary
            // totals survive a refresh.
            _shop = null;
            _lines = null;
            _drillDown = null;
            _supplierInvoice = null;
            _queryTransactions = null;
        }
        public void RefreshQueryInfo()
        {
            // Clears the header's query cache and each line's query cache, so icons are rebuilt on
            // the next read. Iterating DocumentLines loads the lines if they are not cached.
            _queryTransactions = null;
            foreach (FCPendInvoiceCreditLine line in DocumentLines)
            {
                line.RefreshQueryInfo();
            }
        }
        public void RefreshTotals()
        {
            // Sums every line and rounds each total to two decimals with Math.Round's default
            // to-even midpoint rule. For example, lines with net 50.00 and -80.00 give a total net
            // of -30.00.
            double val = 0.0;
            double tax = 0.0;
            foreach (FCPendInvoiceCreditLine line in DocumentLines)
            {
                val += line.LineNetValue;
                tax += line.LineTaxValue;
            }
            TotalNetValue = Math.Round(val, 2);
            TotalTaxValue = Math.Round(tax, 2);
            // A negative net turns the document into a credit note. A non-negative net leaves
            // DocumentType as it was, so this never switches a document back to an invoice.
            if (TotalNetValue < 0)
                DocumentType = DocumentTypeEnum.CreditNote;
        }
        public void AppendErrorMessage(string errorMessage)
        {
            // HasError also counts line errors. When only a line has an error, the header text
            // becomes a line break followed by the new message.
            if (HasError)
            {
                ErrorMessage = string.Format("{0}{1}{2}", ErrorMessage, System.Environment.NewLine, errorMessage);
            }
            else
            {
                ErrorMessage = errorMessage;
            }
        }
        public override void Update()
        {
            // Stamps the current Sage user when no login name is set, before the base save runs.
            if (string.IsNullOrEmpty(LoginName))
            {
                LoginName = SageApplication.SageUserName;
            }
            base.Update();
        }
        /// <summary>
        /// The header is saved before the lines so its InvoiceCreditID can be copied onto each
        /// line. Without a transaction, a header that saved successfully stays saved even if a line
        /// fails.
        /// </summary>
        public void UpdateFull(bool useTransaction)
        {
            try
            {
                bool errorFound = false;
                if (useTransaction)
                {
                    DataServer.BeginTransaction();
                }
                this.Update();
                foreach (FCPendInvoiceCreditLine line in DocumentLines)
                {
                    // Each line failure is caught separately, so every line is attempted and each
                    // failing line keeps its own message before one combined failure is raised.
                    try
                    {
                        // Links the line to this header's ID, which is taken after this.Update()
                        // has run.
                        line.InvoiceCreditID = this.InvoiceCreditID;
                        line.Update();
                    }
                    catch (Exception ex)
                    {
                        errorFound = true;
                        line.ErrorMessage = ex.Message;
                    }
                }
                if (errorFound)
                {
                    throw new Exception(string.Format(Properties.Resources.MsgError_ChildUpdateFailed, "Document Line"));
                }
                if (useTransaction)
                {
                    DataServer.Commit();
                }
            }
            catch (Exception ex)
            {
                // On any failure the whole transaction is rolled back when one was opened. The
                // message is kept on the header and the exception is thrown on to the caller.
                if (useTransaction)
                {
                    DataServer.Rollback();
                }
                ErrorMessage = ex.Message;
                throw ex;
            }
        }
        protected override void Populate(OleDbDataReader reader)
        {
            // The caches are cleared before the base reads the new row, so lazily loaded relations
            // are fetched again for that row.
            RefreshRunTimeProperties();
            base.Populate(reader);
        }
        #endregion
    }
}
