/*
 * Document type and posting status enums, and the IDocument contract, which exposes an invoice or
 * credit note's header values, totals and error state along with links to its supplier invoice,
 * shop and lines.
 */
using System;
using System.Data;
using System.Drawing;

using Obtaza.PrideLia.Franchise.BusinessObjects;
using Obtaza.PrideLia.BusinessObjects;

namespace Obtaza.PrideLia.Franchise
{
    public enum DocumentTypeEnum
    {
        Invoice = 0,
        CreditNote = 1,

        /// <summary>
        /// Credit is an alias of CreditNote, with the same value 1.
        /// </summary>
        Credit = CreditNote
    }

    public enum DocumentPostedStatusEnum
    {
        NotPosted = 0,

        PartiallyPosted = 1,

        Posted = 2,

        /// <summary>
        /// Pending, InSage and FullyPosted reuse 0 and 2, so a switch cannot list an alias and its
        /// original as separate cases; LoadPending compares the stored status with NotPosted as 0.
        /// </summary>
        Pending = NotPosted,

        InSage = Posted,

        FullyPosted = Posted
    }

    public interface IDocument
    {
        int InvoiceCreditID { get; set; }

        int SupplierInvoiceID { get; set; }

        int ShopID { get; set; }

        string SupplierCode { get; set; }

        short DocumentTypeID { get; set; }

        DocumentTypeEnum DocumentType { get; set; }

        string DocumentNumber { get; set; }

        DateTime DocumentDate { get; set; }

        double TotalNetValue { get; set; }
        
        double TotalTaxValue { get; set; }
        
        double TotalDiscount { get; set; }

        string LoginName { get; set; }
        
        DateTime RecordTimeStamp { get; set; }

        bool HasError { get; }

        string ErrorMessage { get; set; }

        double TotalGrossValue { get; }

        Image Icon { get; }

        DataTable DrillDown { get; }

        IDocumentLineCollection DocumentLines { get; }

        FCSupplierInvoice SupplierInvoice { get; }

        string SupplierInvoiceNumber{ get; }

        SysShop Shop { get; }

        string ShopDescription { get; }

        bool SpareBit1 { get; set; }

        bool IsPosted { get;  }

        Image QueryIcon { get; }

        void RefreshQueryInfo();
    }

    /// <summary>
    /// The documents of a supplier invoice, pending or posted, as one list.
    /// </summary>
    public interface IDocumentCollection : System.Collections.IList
    {
    }
}
