/*
 * Represents one line of a pending supplier invoice or credit note, with its own error text and
 * links loaded on demand. The header is fetched again by InvoiceCreditID through a new
 * FCPendInvoiceCredits collection instead of using an owner reference. The product is fetched by
 * ProductMappingID. Query status is found by scanning that header's query transactions for entries
 * with this line's number and product code. Update fills a blank login name and refuses to save a
 * line without a tax mapping.
 */
using System;
using System.Data.OleDb;
using System.Drawing;

using Obtaza.CodeBase;
using Obtaza.PrideLia;
using Obtaza.PrideLia.BusinessObjects;
using Obtaza.PrideLia.PersistentObjects;
using Obtaza.PrideLia.Franchise.PersistentObjects;
using Obtaza.PrideLia.Franchise;
using static SageL50Shell.Core.Component;

using Obtaza.PrideLia.Resources;

namespace Obtaza.PrideLia.Franchise.BusinessObjects
{
    public class FCPendInvoiceCreditLine : PersistentFCPendInvoiceCreditLine, IDocumentLine
    {
        /// <summary>
        /// String names of the computed and editable properties declared in this class; each value
        /// matches its property name.
        /// </summary>
        public new const string FIELD_Icon = "Icon";
        public new const string FIELD_ErrorMessage = "ErrorMessage";
        public new const string FIELD_LineGrossValue = "LineGrossValue";
        public new const string FIELD_InvoiceCreditNumber = "InvoiceCreditNumber";
        public new const string FIELD_InvoiceCreditDate = "InvoiceCreditDate";
        public new const string FIELD_ProductCategoryCode = "ProductCategoryCode";
        public new const string FIELD_SpareBit1 = "SpareBit1";
        public new const string FIELD_QueryIcon = "QueryIcon";
        public new const string FIELD_NewNominalCode = "NewNominalCode";
        public new const string FIELD_NewNominalDescr = "NewNominalDescr";
        
        private bool _spareBit1;
        private string _errorMessage;
        private FCPendInvoiceCredit _invoiceCredit;
        private FCProduct _product;
        private string _newNominalCode;
        private string _newNominalDesc;
        private FCQueryTransactionLines _queryTransactionLines;

        public bool SpareBit1
        {
            get { return _spareBit1; }
            set { _spareBit1 = value; }
        }
        
        #region IDocumentLine
        public bool HasError
        {
            get
            {
                // Only this line's own message counts; unlike the header, there is nothing further
                // to check.
                return !string.IsNullOrEmpty(_errorMessage);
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
        public Image QueryIcon
        {
            get
            {
                // An empty match list, or any exception while reading query state, gives the blank
                // icon. Otherwise the check icon is shown when every matched query is closed, the
                // logged icon when every one is logged, and the exclamation icon in any other
                // case.
                try
                {
                    if (QueryTransactionLines.Count == 0)
                        return Obtaza.PrideLia.Resources.Icons.BlankIcon.ToBitmap();
                    else
                    {
                        bool areAllClosed = true;
                        bool areAllLogged = true;
                        foreach (FCQueryTransactionLine line in QueryTransactionLines)
                        {
                            if (!line.ParentQueryTransaction.IsClosed) areAllClosed = false;
                            if (!line.ParentQueryTransaction.IsLogged) areAllLogged = false;
                        }
                        if (areAllClosed)
                            return Obtaza.PrideLia.Resources.Icons.Symbol_Check.ToBitmap();
                        if (areAllLogged)
                            return Obtaza.PrideLia.Resources.Icons.QueryLogged.ToBitmap();
                        return Obtaza.PrideLia.Resources.Icons.Symbol_Exclamation.ToBitmap();
                    }
                }
                catch (Exception) { return Obtaza.PrideLia.Resources.Icons.BlankIcon.ToBitmap(); }
            }
        }
        #endregion
        #region IDocumentLine Custom Fields
        /// <summary>
        /// Gross Value (Net + Tax)
        /// </summary>
        public double LineGrossValue
        {
            get
            {
                return LineNetValue + LineTaxValue;
            }
        }
        /// <summary>
        /// Flag to indicate the change of this Extra Column
        /// </summary>
        public bool SageNominalCodeHasChanged
        {
            get
            {
                // The flag depends only on whether an original code was stored; it does not
                // compare that code with the current SageNominalCode.
                return !string.IsNullOrEmpty(OriginalSageNominalCode);
            }
        }
        #endregion
        
        #region LinkedFields
        /// <summary>
        /// Header - Linked
        /// </summary>
        public FCPendInvoiceCredit InvoiceCreditInfo
        {
            get
            {
                // A failed load leaves the cache null, so the header lookup is retried on the next
                // access.
                if (_invoiceCredit == null)
                {
                    FCPendInvoiceCredits rtns = new FCPendInvoiceCredits();
                    if (rtns.Load(InvoiceCreditID))
                        _invoiceCredit = rtns.First;
                }
                return _invoiceCredit;
            }
        }
        /// <summary>
        /// Franchise Product - Linked
        /// </summary>
        public FCProduct Product
        {
            get
            {
                if (_product == null)
                {
                    // A null result is not cached, so a missing product is looked up again on
                    // every access.
                    _product = FCProducts.Fetch(ProductMappingID);
                }
                return _product;
            }
        }
        /// <summary>
        /// Franchise Product Category Code - Linked
        /// </summary>
        public string ProductCategoryCode
        {
            get
            {
                // Returns empty when either the product or its category is missing.
                if (Product == null) return string.Empty;
                if (Product.Category == null) return string.Empty;
                else return Product.Category.CategoryCode;
            }
        }
        /// <summary>
        /// Supplier Invoice/Cedit Note CN Number - Linked
        /// </summary>
        public string InvoiceCreditNumber
        {
            get
            {
                if (InvoiceCreditInfo == null) return string.Empty;
                else return InvoiceCreditInfo.DocumentNumber;
            }
        }
        /// <summary>
        /// Supplier Invoice/Cedit Note Date - Linked
        /// </summary>
        public DateTime InvoiceCreditDate
        {
            get 
            {
                // DateTime.MinValue stands for "no header found", so callers must treat it as an
                // absent date.
                if (InvoiceCreditInfo == null) return DateTime.MinValue;
                else return InvoiceCreditInfo.DocumentDate;
            }
        }
        #endregion

        #region Editable Fields
        /// <summary>
        /// Nominal Code to update model line in the Posting report..
        /// This is not a persistent property, but used for updating model line.
        /// This piece of work is mainly due to the requirement to file the data
        /// in the different columns. (reported 10/09/2010)
        /// </summary>
        public string NewNominalCode
        {
            get { return _newNominalCode; }
            set { _newNominalCode = value; }
        }
        /// <summary>
        /// Nominal Code to update model line in the Posting report..
        /// This property is editable and sent to the DocumentLine.
        /// </summary>
        public string NewNominalDescr
        {
            get { return _newNominalDesc; }
            set { _newNominalDesc = value; }
        }
        #endregion

        #region Query Logging
        public FCQueryTransactionLines QueryTransactionLines
        {
            get
            {
                // Only query lines whose LineNumber and ProductCode both equal this line's values
                // are kept. When the header cannot be loaded, the result is an empty cached
                // collection.
                if (_queryTransactionLines == null)
                {
                    _queryTransactionLines = new FCQueryTransactionLines();
                    if (InvoiceCreditInfo != null)
                    {
                        foreach (FCQueryTransaction qt in InvoiceCreditInfo.QueryTransactions)
                        {
                            foreach (FCQueryTransactionLine line in qt.Lines)
                            {
                                if (line.LineNumber == LineNumber &&
                                    line.ProductCode == ProductCode)
                                {
                                    _queryTransactionLines.Add(line);
                                }
                            }
                        }
                    }
                }
                return _queryTransactionLines;
            }
        }
        #endregion

        #region Methods
        public void RefreshQueryInfo()
        {
            // The header is cleared as well as the query lines, because the query lines come from
            // the header's query transactions. The next read then reloads both.
            _queryTransactionLines = null;
            _invoiceCredit = null;
        }
        public void AppendErrorMessage(string errorMessage)
        {
            // For example, "A" followed by "B" gives "A", a line break, then "B". When no message
            // exists yet, the new text replaces the empty one.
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
            if (string.IsNullOrEmpty(LoginName))
            {
                LoginName = SageApplication.SageUserName;
            }
            // A zero TaxMappingID stops the save before the base Update runs. Under the header's
            // UpdateFull, this message ends up in the line's ErrorMessage.
            if (TaxMappingID == 0)
            {
                throw new Exception("Tax Code is Missing!");
            }
            base.Update();
        }
        #endregion
    }
}
