/*
 * Wraps one posting record of a supplier invoice and exposes the invoice's number and date, an
 * error or Sage icon, and the gross amount for display. The parent invoice is loaded on first
 * access, and its fields fall back to empty or MinValue when it cannot be found.
 */
using System;
using System.Drawing;

using SageL50Shell.Core;

using Obtaza.PrideLia.Franchise.PersistentObjects;
using Obtaza.PrideLia.Resources;

namespace Obtaza.PrideLia.Franchise.BusinessObjects
{
    /// <summary>
    /// A posting row with derived display values and a lazily loaded parent supplier invoice.
    /// </summary>
    public class FCSupplierInvoicePosting : PersistentFCSupplierInvoicePosting
    {
        #region data fields
        public const String FIELD_SupplierInvoiceNumber = "SupplierInvoiceNumber";
        public const String FIELD_SupplierInvoiceDate = "SupplierInvoiceDate";
        public const String FIELD_Icon = "Icon";
        public const String FIELD_PostedGrossValue = "PostedGrossValue";
        public const String FIELD_ = "";
        #endregion 

        #region object variables
        /// <summary>
        /// Both caches start null and are filled on first read.
        /// </summary>
        private FCPendInvoiceCredits _pendingDocuments;
        private FCSupplierInvoice _supplierInvoice;
        #endregion 

        #region object properties
        /// <summary>
        /// SupplierInvoiceNumber and SupplierInvoiceDate read the parent invoice and fall back to
        /// empty or MinValue when it is missing.
        /// </summary>
        public String SupplierInvoiceNumber
        {
            get
            {
                if (this.SupplierInvoice == null) { return String.Empty; }
                return this.SupplierInvoice.DocumentNumber;
            }
        }
        public DateTime SupplierInvoiceDate
        {
            get
            {
                if (this.SupplierInvoice == null) { return DateTime.MinValue; }
                return this.SupplierInvoice.DocumentDate;
            }
        }
        /// <summary>
        /// Any non-empty PostingError switches the icon to the error symbol.
        /// </summary>
        public Image Icon
        {
            get
            {
                if (this.HasPostingErrors) { return Icons.Symbol_Error.ToBitmap(); }
                return Icons.Sage.ToBitmap();
            }
        }
        /// <summary>
        /// Gross is derived and not stored: for example, a posted net of 80 and tax of 16 give 96.
        /// </summary>
        public Double PostedGrossValue
        {
            get
            {
                return this.PostedNetValue + this.PostedTaxValue;
            }
        }
        /// <summary>
        /// Returns a new empty collection that nothing here loads; it is created once and then
        /// reused.
        /// </summary>
        public FCPendInvoiceCredits PendingDocuments
        {
            get
            {
                if (_pendingDocuments == null)
                {
                    _pendingDocuments = new FCPendInvoiceCredits();
                }
                return _pendingDocuments;
            }
        }
        /// <summary>
        /// Loaded by SupplierInvoiceID through a temporary collection. While the load fails, the
        /// field stays null and the next access tries again.
        /// </summary>
        public FCSupplierInvoice SupplierInvoice
        {
            get 
            {
                if (_supplierInvoice == null)
                {
                    FCSupplierInvoices table = new FCSupplierInvoices();
                    if (table.Load(this.SupplierInvoiceID))
                    {
                        _supplierInvoice = table.First; 
                    }
                }
                return _supplierInvoice; 
            }
        }
        /// <summary>
        /// Empty and null errors both count as no error.
        /// </summary>
        public Boolean HasPostingErrors
        {
            get { return !String.IsNullOrEmpty(this.PostingError); }
        }
        /// <summary>
        /// The setter stores the enum through Convert.ToInt16.
        /// </summary>
        public DocumentTypeEnum DocumentType
        {
            get { return (DocumentTypeEnum)this.DocumentTypeID; }
            set { this.DocumentTypeID = Convert.ToInt16(value); }
        }
        #endregion 
    }
}
