/*
 * Filter choices for drill-down views: document type, posted state, and which date a range applies
 * to.
 */
namespace Obtaza.PrideLia.Franchise.DrillDown
{
    public enum DocumentTypeFilterEnmu
    {
        AllTransactions = 0,

        InvoiceOnly = 1,

        CreditNoteOnly = 2
    }
  
    public enum PostedFilterEnum
    {
        AllTransactions = 0,

        PendingOnly = 1,

        PostedOnly = 2,

        /// <summary>
        /// These names are aliases that share the values above.
        /// </summary>
        Pending = PendingOnly,

        Posted = PostedOnly
    }

    public enum DocumentDateFilterTypeEnum
    {
        PostingDate = 0,

        DocumentDate = 1
    }
}
