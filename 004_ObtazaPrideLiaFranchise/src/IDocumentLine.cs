/*
 * Reasons a document line can be queried, and the IDocumentLine contract for line values, Sage
 * coding, error state and query icon.
 */
using System.Drawing;

namespace Obtaza.PrideLia.Franchise
{
    public enum QueryTypeEnum
    {
        None = 0,

        Incorrect_Price = 1,

        Incorrect_Quantity = 2,
        
        Incorrect_VAT = 3,

        Incorrect_Charge = 4,

        Unrecognized_Charge = 5,

        Other = 6,

        /// <summary>
        /// Undefined and Unknown equal None (0), and Price, Quantity, Finance and Product equal 1,
        /// 2, 4 and 5, so Enum.ToString on such a value may return either name.
        /// </summary>
        Undefined = None,

        Unknown = None,

        Price = Incorrect_Price,

        Quantity = Incorrect_Quantity,

        Finance = Incorrect_Charge,

        Product = Unrecognized_Charge,

        /// <summary>
        /// ShippingError is the only one of the later names with its own value, 7.
        /// </summary>
        ShippingError = 7
    }

    public interface IDocumentLine
    {
        int InvoiceCreditLineID { get; set; }

        int InvoiceCreditID { get; set; }
        
        short LineNumber { get; set; }

        int ProductMappingID { get; set; }

        string ProductCode { get; set; }

        string ProductDescription { get; set; }
    
        double LineQuantity { get; set; }

        double UnitPrice { get; set; }

        double LineNetValue { get; set; }

        double LineDiscountValue { get; set; }

        double TaxRate { get; set; }

        string SageTaxCode { get; set; }

        string SageNominalCode { get; set; }

        string SageNominalDescr { get; set; }

        string SageDepartment { get; set; }

        double LineTaxValue { get; }

        double LineGrossValue { get; }

        bool SpareBit1 { get; set; }

        Image QueryIcon { get; }

        bool HasError { get; }

        void RefreshQueryInfo();
    }

    /// <summary>
    /// The lines of a document, pending or posted; the indexer gives each as an IDocumentLine.
    /// </summary>
    public interface IDocumentLineCollection : System.ComponentModel.IBindingList
    {
        /// <summary>
        /// Hides the IList object indexer with new, so callers get an IDocumentLine without a cast;
        /// setting an item still goes through IList.
        /// </summary>
        new IDocumentLine this[int index] { get; }
    }
}
