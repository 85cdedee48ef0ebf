/*
 * Loads and totals posted invoice and credit headers, in the same way as the pending collection
 * but reading the posted table. Each load builds SQL text and returns the inherited Load result,
 * which reports whether any rows were found. The date-range load joins headers to their supplier
 * invoices.
 */
using System;
using System.Globalization;
using Obtaza.PrideLia.Franchise.PersistentObjects;
using SageL50Shell.Core;
using Obtaza.PrideLia;
using System.Text;

namespace Obtaza.PrideLia.Franchise.BusinessObjects
{
    /// <summary>
    /// Represents a collection of FCPostInvoiceCredit objects
    /// </summary>
    public class FCPostInvoiceCredits : PersistentFCPostInvoiceCreditCollection<FCPostInvoiceCredit>, IDocumentCollection
    {
        #region Constructors
        public FCPostInvoiceCredits()
            : base(Component.DataServer)
        {

        }
        #endregion Constructors

        #region Standard Methods
        /// <summary>
        /// New items are marked Added before being returned, so an object from AddNew starts out as
        /// a new row.
        /// </summary>
        protected override object AddNewCore()
        {
            FCPostInvoiceCredit _fcPostInvoiceCredit = (FCPostInvoiceCredit)base.AddNewCore();
            _fcPostInvoiceCredit.RowState = System.Data.DataRowState.Added;
            return _fcPostInvoiceCredit;
        }
        #endregion Standard Methods

        #region Load Methods

        /// <summary>
        /// Loads all posted headers for one supplier invoice, newest document date first, then by
        /// type and number.
        /// </summary>
        public bool LoadBySupplierInvoice(int supplierInvoiceID)
        {
            string sql = @"select * from {0} where {1} = {2} order by {3} desc, {4}, {5}";
            sql = string.Format(sql, _tableName,
                FCPostInvoiceCredit.FIELD_SupplierInvoiceID, supplierInvoiceID.ToString(),
                FCPostInvoiceCredit.FIELD_DocumentDate, FCPostInvoiceCredit.FIELD_DocumentTypeID, FCPostInvoiceCredit.FIELD_DocumentNumber);
            return base.Load(base.PrepareTextCommand(sql));
        }

        /// <summary>
        /// Filters on a document-date range with both ends included. When documentNumber is neither
        /// null nor empty, it also requires the supplier invoice's document number to contain the
        /// trimmed text.
        /// </summary>
        public bool Load(DateTime dateFrom, DateTime dateTo, string documentNumber)
        {
            StringBuilder sb = new StringBuilder();
            sb.AppendLine(string.Format("select a.*"));
            sb.AppendLine(string.Format("from {0} a, {1} b", FCPostInvoiceCredit.TableName, FCSupplierInvoice.TableName));
            sb.AppendLine(string.Format("where a.{0} = b.{0}", FCPostInvoiceCredit.FIELD_SupplierInvoiceID));
            // Invariant culture keeps the slash separator in the #-delimited month/day/year
            // literals, whatever the machine's culture.
            sb.AppendLine(string.Format("and a.{0} between #{1}# and #{2}#", FCPostInvoiceCredit.FIELD_DocumentDate, dateFrom.ToString("MM/dd/yyyy", CultureInfo.InvariantCulture), dateTo.ToString("MM/dd/yyyy", CultureInfo.InvariantCulture)));
            if (!string.IsNullOrEmpty(documentNumber))
                sb.AppendLine(string.Format("and b.{0} like '%{1}%'", FCPostInvoiceCredit.FIELD_DocumentNumber, documentNumber.Trim().Replace("'", "''")));
            sb.AppendLine(string.Format("order by    a.{0} desc, a.{1}, a.{2}", FCPostInvoiceCredit.FIELD_DocumentDate, FCPostInvoiceCredit.FIELD_DocumentTypeID, FCPostInvoiceCredit.FIELD_DocumentNumber));
            return Load(PrepareTextCommand(sb.ToString()));
        }
        #endregion Load Methods

        #region Utility Methods

        /// <summary>
        /// Sums net and tax over all posted headers of one supplier invoice; a single header with
        /// net 80 and tax 16 gives 96.
        /// </summary>
        public static double GetTotalDocumentAmount(int supplierInvoiceID)
        {
            StringBuilder sb = new StringBuilder();
            sb.AppendLine(string.Format(@"select  sum({0})+sum({1})", PersistentFCPostInvoiceCredit.FIELD_TotalNetValue, PersistentFCPostInvoiceCredit.FIELD_TotalTaxValue));
            sb.AppendLine(string.Format(@"from      {0}", FCPostInvoiceCredit.TableName));
            sb.AppendLine(string.Format(@"where     {0} = {1}", PersistentFCPostInvoiceCredit.FIELD_SupplierInvoiceID, supplierInvoiceID));
            return Obtaza.PrideLia.ComponentManager.ExecuteScalarAsDouble(Obtaza.PrideLia.ComponentManager.PrepareSPCommand(sb.ToString()));
        }
        #endregion Utility Methods
    }
}
