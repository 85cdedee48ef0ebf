/*
 * Holds posted invoice and credit lines and loads one header's lines, ordered by line number, for
 * the header's DocumentLines property.
 */
using System.Linq;
using SageL50Shell.Core;
using Obtaza.PrideLia.Franchise.PersistentObjects;

namespace Obtaza.PrideLia.Franchise.BusinessObjects
{
    /// <summary>
    /// Represents a collection of FCPostInvoiceCreditLine objects
    /// </summary>
    public class FCPostInvoiceCreditLines : PersistentFCPostInvoiceCreditLineCollection<FCPostInvoiceCreditLine>, IDocumentLineCollection
    {
        #region Constructors
        public FCPostInvoiceCreditLines()
            : base(Component.DataServer)
        {

        }
        #endregion Constructors

        #region Standard Methods
        /// <summary>
        /// New lines get the Added row state before being returned.
        /// </summary>
        protected override object AddNewCore()
        {
            FCPostInvoiceCreditLine _FCPostInvoiceCreditLine = (FCPostInvoiceCreditLine)base.AddNewCore();
            _FCPostInvoiceCreditLine.RowState = System.Data.DataRowState.Added;
            return _FCPostInvoiceCreditLine;
        }

        /// <summary>
        /// Exposes the typed indexer as IDocumentLine for callers that use the interface.
        /// </summary>
        IDocumentLine IDocumentLineCollection.this[int index] { get { return this[index]; } }

        #endregion Standard Methods

        #region Load Methods
        /// <summary>
        /// Returns the inherited Load result, which tells whether any line was found for invoiceID.
        /// </summary>
        public bool LoadByInvoice(int invoiceID)
        {
            string sql = @"select * from {0} where {1} = {2} order by {3}";
            sql = string.Format(sql, _tableName, FCPostInvoiceCreditLine.FIELD_InvoiceCreditID, invoiceID.ToString(), FCPostInvoiceCreditLine.FIELD_LineNumber);
            return base.Load(base.PrepareTextCommand(sql));
        }
        #endregion Load Methods

      
    }
}
