/*
 * Holds the lines of pending invoices and credits, and loads them either for one header or for
 * every header of a supplier invoice. Both loads build SQL text and return the inherited Load
 * result, which tells whether any rows were found.
 */
using System.Linq;
using System.Text;
using SageL50Shell.Core;
using Obtaza.PrideLia.Franchise.PersistentObjects;

namespace Obtaza.PrideLia.Franchise.BusinessObjects
{
    /// <summary>
    /// Represents a collection of FCPendInvoiceCreditLine objects
    /// </summary>
    public class FCPendInvoiceCreditLines : PersistentFCPendInvoiceCreditLineCollection<FCPendInvoiceCreditLine>, IDocumentLineCollection
    {
        #region Constructors
        public FCPendInvoiceCreditLines()
            : base(Component.DataServer)
        {

        }
        #endregion Constructors

        #region Standard Methods
        /// <summary>
        /// New lines get the Added row state before being returned, as in the header collection.
        /// </summary>
        protected override object AddNewCore()
        {
            FCPendInvoiceCreditLine _FCPendInvoiceCreditLine = (FCPendInvoiceCreditLine)base.AddNewCore();
            _FCPendInvoiceCreditLine.RowState = System.Data.DataRowState.Added;
            return _FCPendInvoiceCreditLine;
        }

        /// <summary>
        /// Lets code that holds this collection as IDocumentLineCollection read its items as
        /// IDocumentLine through the typed indexer.
        /// </summary>
        IDocumentLine IDocumentLineCollection.this[int index] { get { return this[index]; } }

        #endregion Standard Methods

        #region Load Methods

        /// <summary>
        /// Loads one header's lines in line-number order.
        /// </summary>
        public bool LoadByInvoice(int invoiceID)
        {
            string sql = @"select * from {0} where {1} = {2} order by {3}";
            sql = string.Format(sql, _tableName, FCPendInvoiceCreditLine.FIELD_InvoiceCreditID, invoiceID.ToString(), FCPendInvoiceCreditLine.FIELD_LineNumber);
            return base.Load(base.PrepareTextCommand(sql));
        }

        /// <summary>
        /// Joins lines to their headers on the invoice/credit ID and keeps the lines whose header
        /// belongs to the given supplier invoice. Results are ordered by header document number and
        /// then product description, so the lines of one document stay together.
        /// </summary>
        public bool LoadPendingBySupplierInvoice(int supplierInvoiceID)
        {
            StringBuilder sb = new StringBuilder();
            sb.AppendLine(string.Format(@"select    a.*", FCPendInvoiceCreditLine.TableName));
            sb.AppendLine(string.Format(@"from      {0} a, {1} b", FCPendInvoiceCreditLine.TableName, FCPendInvoiceCredit.TableName));
            sb.AppendLine(string.Format(@"where     a.{0} = b.{0}", FCPendInvoiceCreditLine.FIELD_InvoiceCreditID));
            sb.AppendLine(string.Format(@"and       b.{0} = {1}", FCPendInvoiceCredit.FIELD_SupplierInvoiceID, supplierInvoiceID));
            sb.AppendLine(string.Format(@"order by  b.{0}, a.{1}", FCPendInvoiceCredit.FIELD_DocumentNumber, FCPendInvoiceCreditLine.FIELD_ProductDescription));
            sb.AppendLine(string.Format(@"", FCPendInvoiceCreditLine.TableName));
            return base.Load(PrepareTextCommand(sb.ToString()));
        }

        #endregion Load Methods
      
    }
}
