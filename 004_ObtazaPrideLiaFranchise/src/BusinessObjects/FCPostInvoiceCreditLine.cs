using System.Linq;
using System.Drawing;
using Obtaza.PrideLia.Franchise.PersistentObjects;
using Obtaza.PrideLia.Resources;

namespace Obtaza.PrideLia.Franchise.BusinessObjects
{
    /// <summary>
    /// Represents the line values on an FCPostInvoiceCredit object. It inherits
    /// from PersistentFCPostInvoiceCreditLine, which provides the standard persistence operations
    /// (Update, Load and Delete).
    /// </summary>
    public class FCPostInvoiceCreditLine : PersistentFCPostInvoiceCreditLine, IDocumentLine
    {
        #region Fields
        /// <summary>
        /// Held only in memory; not part of the persisted fields shown.
        /// </summary>
        public const string FIELD_SpareBit1 = "SpareBit1";
        private bool _spareBit1;

        private FCPostInvoiceCredit _invoiceCredit;
        private FCQueryTransactionLines _queryTransactionLines;
        #endregion Fields

        #region Properties

        public bool SpareBit1
        {
            get { return _spareBit1; }
            set { _spareBit1 = value; }
        }

        /// <summary>
        /// A posted line was checked before it was posted, so it never reports an error.
        /// </summary>
        public bool HasError
        {
            get { return false; }
        }

        /// <summary>
        /// Returns the total gross value of the line(sum of net and tax)
        /// </summary>
        public double LineGrossValue
        {
            get
            {
                // Calculate the line gross amount
                double Value = this.LineNetValue + this.LineTaxValue;
                return Value;
            }
        }

        /// <summary>
        /// The parent document is loaded once by InvoiceCreditID and cached. If it cannot be found,
        /// QueryTransactionLines fails when it dereferences it.
        /// </summary>
        public FCPostInvoiceCredit 
            InvoiceCreditInfo
        {
            get
            {
                if (_invoiceCredit == null)
                {
                    FCPostInvoiceCredits _fcpostInvoiceCredits = new FCPostInvoiceCredits();
                    if (_fcpostInvoiceCredits.Load(InvoiceCreditID))
                        _invoiceCredit = _fcpostInvoiceCredits.First;
                }
                return _invoiceCredit;
            }
        }
        
        /// <summary>
        /// Query Icon
        /// </summary>
        public Image QueryIcon
        {
            get
            {
                if (QueryTransactionLines.Count == 0)
                    return Icons.BlankIcon.ToBitmap();

                // Same precedence as the document icon, but worked out from the parent query of
                // each matched line.
                bool allClosed = true;
                bool allLogged = true;
                foreach (FCQueryTransactionLine _line in QueryTransactionLines)
                {
                    if (!_line.ParentQueryTransaction.IsClosed)
                        allClosed = false;
                    if (!_line.ParentQueryTransaction.IsLogged)
                        allLogged = false;
                }

                if (allClosed)
                    return Icons.Symbol_Check.ToBitmap();

                if (allLogged)
                    return Icons.QueryLogged.ToBitmap();

                return Icons.Symbol_Exclamation.ToBitmap();
            }
        }

        /// <summary>
        /// Represents a list of queries logged for this document line
        /// </summary>
        public FCQueryTransactionLines QueryTransactionLines
        {
            get
            {
                if (_queryTransactionLines == null)
                {
                    _queryTransactionLines = new FCQueryTransactionLines();

                    // A query line belongs to this line only when both line number and product
                    // code match; matching on the number alone would pick up lines whose numbering
                    // changed.
                    foreach (FCQueryTransaction _qt in this.InvoiceCreditInfo.QueryTransactions)
                    {
                        foreach (FCQueryTransactionLine _line in _qt.Lines)
                        {
                            if (_line.LineNumber == LineNumber && _line.ProductCode == ProductCode)
                                _queryTransactionLines.Add(_line);
                        }
                    }
                   
                }
                return _queryTransactionLines;
            }
        }
       

        #endregion Properties
        
        #region Utility Methods

        public void RefreshQueryInfo()
        {
            // This line's cache and its cached parent copy are cleared, so both are reloaded on
            // next use.
            _queryTransactionLines = null;
            _invoiceCredit = null;
        }

        #endregion Utility Methods
    }
}
