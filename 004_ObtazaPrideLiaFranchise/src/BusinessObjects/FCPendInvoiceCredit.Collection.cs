/*
 * Loads and totals pending invoice and credit headers, and manages one placeholder header with a
 * single line. Each query is built as SQL text and run through the inherited Load, which reports
 * whether any rows were found. The date-range load joins each header to its supplier invoice.
 * CreateDummyRecords saves a header with supplier code DUMMY and login SYSTEM. LoadDummy and
 * DeleteDummyRecord find that header by exactly those two values, so the values must stay the same
 * across all three methods.
 */
using System;
using System.Globalization;
using System.Linq;
using System.Text;
using Obtaza.PrideLia.Franchise.PersistentObjects;
using SageL50Shell.Core;
using Obtaza.PrideLia;

namespace Obtaza.PrideLia.Franchise.BusinessObjects
{
    /// <summary>
    /// Represents a collection of FCPendInvoiceCredit objects
    /// </summary>
    public class FCPendInvoiceCredits : PersistentFCPendInvoiceCreditCollection<FCPendInvoiceCredit>, IDocumentCollection
    {
        #region Constructors
        public FCPendInvoiceCredits()
            : base(Component.DataServer)
        {

        }
        #endregion Constructors

        #region Standard Methods
        /// <summary>
        /// Each new item gets the Added row state before it reaches the caller, so an object made
        /// through AddNew starts out as a new row rather than an unchanged one.
        /// </summary>
        protected override object AddNewCore()
        {
            FCPendInvoiceCredit _fcPendInvoiceCredit = (FCPendInvoiceCredit)base.AddNewCore();
            _fcPendInvoiceCredit.RowState = System.Data.DataRowState.Added;
            return _fcPendInvoiceCredit;
        }
        #endregion Standard Methods

        #region Load Methods
        
        /// <summary>
        /// Loads every header tied to one supplier invoice, newest document date first, then by
        /// document type and number within a date. The integer ID goes into the SQL as a bare
        /// number, so it needs no quoting.
        /// </summary>
        public bool LoadBySupplierInvoice(int supplierInvoiceID)
        {
            string sql = @"select * from {0} where {1} = {2} order by {3} desc, {4}, {5}";
            sql = string.Format(sql, _tableName,
                FCPendInvoiceCredit.FIELD_SupplierInvoiceID, supplierInvoiceID.ToString(),
                FCPendInvoiceCredit.FIELD_DocumentDate, FCPendInvoiceCredit.FIELD_DocumentTypeID, FCPendInvoiceCredit.FIELD_DocumentNumber);
            return base.Load(base.PrepareTextCommand(sql));
        }
        
        /// <summary>
        /// Loads headers whose document date lies in the range, with both ends included, joined to
        /// the supplier invoice table on the supplier invoice ID. When documentNumber is null or
        /// empty, no number filter is added; otherwise the supplier invoice's document number must
        /// contain the trimmed text.
        /// </summary>
        public bool Load(DateTime dateFrom, DateTime dateTo, string documentNumber)
        {
            StringBuilder sb = new StringBuilder();
            sb.AppendLine(string.Format("select a.*"));
            sb.AppendLine(string.Format("from {0} a, {1} b", FCPendInvoiceCredit.TableName, FCSupplierInvoice.TableName));
            sb.AppendLine(string.Format("where a.{0} = b.{0}", FCPendInvoiceCredit.FIELD_SupplierInvoiceID));
            // The dates are written as #-delimited month/day/year literals. Invariant culture
            // keeps the separator a slash on any machine, so a date with month 3 and day 5 is
            // always written as 03/05/ followed by the four-digit year.
            sb.AppendLine(string.Format("and a.{0} between #{1}# and #{2}#", FCPendInvoiceCredit.FIELD_DocumentDate, dateFrom.ToString("MM/dd/yyyy", CultureInfo.InvariantCulture), dateTo.ToString("MM/dd/yyyy", CultureInfo.InvariantCulture)));
            if (!string.IsNullOrEmpty(documentNumber))
                sb.AppendLine(string.Format("and b.{0} like '%{1}%'", FCPendInvoiceCredit.FIELD_DocumentNumber, documentNumber.Trim().Replace("'", "''")));
            sb.AppendLine(string.Format("order by    a.{0} desc, a.{1}, a.{2}", FCPendInvoiceCredit.FIELD_DocumentDate, FCPendInvoiceCredit.FIELD_DocumentTypeID, FCPendInvoiceCredit.FIELD_DocumentNumber));
            return Load(PrepareTextCommand(sb.ToString()));
        }

        #endregion Load Methods

        #region Utility Methods

        /// <summary>
        /// Returns net plus tax summed over every header of one supplier invoice; for example, two
        /// headers with net 100 and 50 and tax 20 and 10 give 150 + 30 = 180. The command comes
        /// from ComponentManager rather than from this collection, which lets the method be static.
        /// </summary>
        public static double GetTotalDocumentAmount(int supplierInvoiceID)
        {
            StringBuilder sb = new StringBuilder();
            sb.AppendLine(string.Format(@"select  sum({0})+sum({1})", PersistentFCPendInvoiceCredit.FIELD_TotalNetValue, PersistentFCPendInvoiceCredit.FIELD_TotalTaxValue));
            sb.AppendLine(string.Format(@"from      {0}", FCPendInvoiceCredit.TableName));
            sb.AppendLine(string.Format(@"where     {0} = {1}", PersistentFCPendInvoiceCredit.FIELD_SupplierInvoiceID, supplierInvoiceID));
            return Obtaza.PrideLia.ComponentManager.ExecuteScalarAsDouble( Obtaza.PrideLia.ComponentManager.PrepareSPCommand(sb.ToString()));
        }

        /// <summary>
        /// Loads the placeholder header written by CreateDummyRecords, matched on supplier code
        /// DUMMY and login SYSTEM; returns false when no such header exists.
        /// </summary>
        public bool LoadDummy()
        {
            StringBuilder sb = new StringBuilder();
            sb.AppendLine(string.Format(@"select    *"));
            sb.AppendLine(string.Format(@"from      {0}", FCPendInvoiceCredit.TableName));
            sb.AppendLine(string.Format(@"where     {0}='DUMMY'", FCPendInvoiceCredit.FIELD_SupplierCode));
            sb.AppendLine(string.Format(@"and       {0}='SYSTEM'", FCPendInvoiceCredit.FIELD_LoginName));
            return base.Load(PrepareTextCommand(sb.ToString()));
        }

        /// <summary>
        /// Removes the placeholder header and the line at index 0 of its lines inside one
        /// transaction, and returns quietly when LoadDummy finds nothing. Only the first loaded
        /// header and its first line are deleted, which matches the single line that
        /// CreateDummyRecords adds.
        /// </summary>
        public static void DeleteDummyRecord()
        {
            try
            {
                FCPendInvoiceCredits _fcPendInvoiceCredits = new FCPendInvoiceCredits();
                if (!_fcPendInvoiceCredits.LoadDummy())
                    return;

                Component.DataServer.BeginTransaction();

                FCPendInvoiceCreditLines _fcPendInvoiceCreditLines = new FCPendInvoiceCreditLines();
                // The line is deleted before its header, so no line is left referring to a header
                // that is already gone.
                _fcPendInvoiceCreditLines.Delete(((FCPendInvoiceCreditLine)_fcPendInvoiceCredits.First.DocumentLines[0]).InvoiceCreditLineID);
                _fcPendInvoiceCredits.Delete(_fcPendInvoiceCredits.First.InvoiceCreditID);

                Component.DataServer.Commit();
            }
            catch(Exception _ex)
            {
                // Any failure undoes both deletes. The new exception carries only the inner
                // message after two line breaks: "Cannot delete dummy record, error:", then a
                // blank line, then the message.
                Component.DataServer.Rollback();
                throw new Exception(string.Format("Cannot delete dummy record, error: {0}{0}{1}", 
                    Environment.NewLine, _ex.Message));
            }
        }

        /// <summary>
        /// Builds and saves one placeholder header with a single zero-quantity line. Nothing is
        /// created when there are no shops, because the header takes the first shop's ID.
        /// </summary>
        public static void CreateDummyRecords()
        {
            try
            {
                if (Obtaza.PrideLia.ComponentManager.Shops.Count == 0)
                    return;

                FCPendInvoiceCredit _fcPendInvoiceCredit = new FCPendInvoiceCredits().AddNew();
                _fcPendInvoiceCredit.DocumentDate = DateTime.Today;
                _fcPendInvoiceCredit.DocumentNumber = "DUMMY";
                _fcPendInvoiceCredit.DocumentType = DocumentTypeEnum.Invoice;
                _fcPendInvoiceCredit.LoginName = "SYSTEM";
                _fcPendInvoiceCredit.ShopID = Obtaza.PrideLia.ComponentManager.Shops.First.ShopID;
                _fcPendInvoiceCredit.SupplierCode = "DUMMY";
                _fcPendInvoiceCredit.SysNotes = "";

                FCPendInvoiceCreditLine _fcPendInvoiceCreditLine = (FCPendInvoiceCreditLine)_fcPendInvoiceCredit.DocumentLines.AddNew();
                _fcPendInvoiceCreditLine.LineNumber = 1;
                _fcPendInvoiceCreditLine.LineQuantity = 0;
                _fcPendInvoiceCreditLine.LoginName = "SYSTEM";
                _fcPendInvoiceCreditLine.ProductDescription = "NONE";
                _fcPendInvoiceCreditLine.ProductCode = "NONE";
                _fcPendInvoiceCreditLine.SageNominalCode = "NA";
                _fcPendInvoiceCreditLine.SageDepartment = "NA";
                // The line takes the first tax code and the first product category as its
                // mappings, so this step relies on both lookups having a first item.
                _fcPendInvoiceCreditLine.TaxMappingID = ComponentManager.FCTaxCodes.First.TaxCodeID;
                _fcPendInvoiceCreditLine.SageTaxCode = "NA";
                _fcPendInvoiceCreditLine.ProductMappingID = ComponentManager.FCProductCategorys.First.ProductCategoryID;

                // The header and its line are saved together through UpdateFull(true); any failure
                // is rethrown in the same two-line-break message format as DeleteDummyRecord.
                _fcPendInvoiceCredit.UpdateFull(true);
            }
            catch(Exception _ex)
            {
                throw new Exception(string.Format("Cannot create dummy record, error: {0}{0}{1}", Environment.NewLine, _ex.Message));
            }
        }

        #endregion Utility Methods
    }
}
