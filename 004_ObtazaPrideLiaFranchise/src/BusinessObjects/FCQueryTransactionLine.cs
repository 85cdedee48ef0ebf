/*
 * Wraps one line of a query: a product line on the queried document together with the query type
 * and notes entered against it. The line reaches its header through ParentQueryTransaction and the
 * header's Document, then picks the matching document line by line number and product code. The
 * amount and description properties read from that line, with empty or zero fallbacks. Saving goes
 * through Update, which validates the query type and notes first.
 */
using System;

using Obtaza.PrideLia.Franchise.PersistentObjects;

namespace Obtaza.PrideLia.Franchise.BusinessObjects
{
    /// <summary>
    /// A query line that reads document-line values through its parent query and validates before
    /// it is saved.
    /// </summary>
    public class FCQueryTransactionLine : PersistentFCQueryTransactionLine
    {
        #region data fields
        public const string FIELD_QueryType = "QueryType";
        public const string FIELD_ProductFullDescription = "ProductFullDescription";
        public const string FIELD_LineQuantity = "LineQuantity";
        public const string FIELD_UnitPrice = "UnitPrice";
        public const string FIELD_LineNetValue = "LineNetValue";
        public const string FIELD_LineTaxValue = "LineTaxValue";
        public const string FIELD_LineGrossValue = "LineGrossValue";
        public const string FIELD_TaxRate = "TaxRate";
        #endregion 

        #region object variables
        /// <summary>
        /// Both caches are filled on first read and can also be set directly by callers that
        /// already hold the objects.
        /// </summary>
        private FCQueryTransaction _parentQueryTransaction;
        private IDocumentLine _documentLine;
        #endregion 

        #region object properties
        /// <summary>
        /// Loaded by QueryTransactionID when not supplied. A null result is retried on the next
        /// access.
        /// </summary>
        public FCQueryTransaction ParentQueryTransaction
        {
            get
            {
                if (_parentQueryTransaction == null)
                {
                    _parentQueryTransaction = FCQueryTransactions.Fetch(this.QueryTransactionID);
                }
                return _parentQueryTransaction;
            }
            set { _parentQueryTransaction = value; }
        }
        /// <summary>
        /// Resolved through GetDocumentLine and cached, so later changes to LineNumber or
        /// ProductCode do not take effect until the property is set again.
        /// </summary>
        public IDocumentLine DocumentLine
        {
            get
            {
                if (_documentLine == null)
                {
                    _documentLine = this.GetDocumentLine();
                }
                return _documentLine;
            }
            set { _documentLine = value; }
        }
        /// <summary>
        /// DocumentNumber and DocumentDate come from the parent's document, not from this line.
        /// They fall back to empty or MinValue when the parent or its document is missing.
        /// </summary>
        public String DocumentNumber
        {
            get
            {
                if (this.ParentQueryTransaction == null) { return String.Empty; }
                if (this.ParentQueryTransaction.Document == null) { return String.Empty; }
                return this.ParentQueryTransaction.Document.DocumentNumber;
            }
        }
        public DateTime DocumentDate
        {
            get
            {
                if (this.ParentQueryTransaction == null) { return DateTime.MinValue; }
                if (this.ParentQueryTransaction.Document == null) { return DateTime.MinValue; }
                return this.ParentQueryTransaction.Document.DocumentDate;
            }
        }
        /// <summary>
        /// The wrappers below return empty or zero only when DocumentLine is null. When the
        /// fallback line from GetDocumentLine is used, they return whatever that new line holds.
        /// </summary>
        public String ProductFullDescription
        {
            get
            {
                if (this.DocumentLine == null) { return String.Empty; }
                // For example, product code ABC with description Widget is shown as "[ABC]
                // Widget".
                return String.Format("[{0}] {1}", this.DocumentLine.ProductCode, this.DocumentLine.ProductDescription);
            }
        }
        public Double LineQuantity
        {
            get
            {
                if (this.DocumentLine == null) { return 0D; }
                return this.DocumentLine.LineQuantity;
            }
        }
        public Double UnitPrice
        {
            get
            {
                if (this.DocumentLine == null) { return 0D; }
                return this.DocumentLine.UnitPrice;
            }
        }
        public Double LineNetValue
        {
            get
            {
                if (this.DocumentLine == null) { return 0D; }
                return this.DocumentLine.LineNetValue;
            }
        }
        public Double LineTaxValue
        {
            get
            {
                if (this.DocumentLine == null) { return 0D; }
                return this.DocumentLine.LineTaxValue;
            }
        }
        public Double LineGrossValue
        {
            get
            {
                if (this.DocumentLine == null) { return 0D; }
                return this.DocumentLine.LineGrossValue;
            }
        }
        public Double TaxRate
        {
            get
            {
                if (this.DocumentLine == null) { return 0D; }
                return this.DocumentLine.TaxRate;
            }
        }
        /// <summary>
        /// The stored integer is cast to the enum and back. A stored 0 or an unknown value passes
        /// through unchanged.
        /// </summary>
        public QueryTypeEnum QueryType
        {
            get { return (QueryTypeEnum)this.QueryTypeID; }
            set { this.QueryTypeID = Convert.ToInt32(value); }
        }
        #endregion 

        #region object private methods
        /// <summary>
        /// Returns null only when the parent query or its document is missing. If no document line
        /// has both the same LineNumber and the same ProductCode, it returns a new empty
        /// FCPendInvoiceCreditLine instead of null.
        /// </summary>
        private IDocumentLine GetDocumentLine()
        {
            if (this.ParentQueryTransaction == null) { return null; }
            if (this.ParentQueryTransaction.Document == null) { return null; }
            foreach (IDocumentLine documentLine in this.ParentQueryTransaction.Document.DocumentLines)
            {
                // Both keys must match; a line with the right number but a different product code
                // is skipped.
                if (documentLine.LineNumber == this.LineNumber && documentLine.ProductCode == this.ProductCode)
                {
                    return documentLine;
                }
            }
            return new FCPendInvoiceCreditLine();
        }
        #endregion 

        #region object public methods
        /// <summary>
        /// Requires a defined query type and non-empty notes, and truncates notes longer than the
        /// column's MaxLength instead of rejecting them.
        /// </summary>
        public void ValidateForUpdate()
        {
            if (this.QueryType == QueryTypeEnum.Undefined)
            {
                throw new Exception("Please specify a Customer Service Request Type");
            }
            if (String.IsNullOrEmpty(this.QueryNotes))
            {
                throw new Exception("Please specify some Customer Service Request Notes");
            }
            if (this.QueryNotes.Length > base._queryNotes.MaxLength)
            {
                this.QueryNotes = this.QueryNotes.Substring(0, base._queryNotes.MaxLength);
            }
        }
        /// <summary>
        /// Validation runs before the base write, so a line with no type or notes is never written.
        /// </summary>
        public override void Update()
        {
            this.ValidateForUpdate();
            base.Update();
        }
        #endregion 
    }
}
