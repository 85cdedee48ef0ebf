/*
 * Loads and deletes supplier invoice rows through SQL text built against the franchise tables.
 * Each load method builds one select, binds any document-number value as a positional ? parameter
 * through AddParameter, and passes the command to the base Load, returning its result. The
 * date-range loaders find invoices through their pending or posted invoice/credit rows, so the
 * range applies to those rows' document dates, while results are sorted by the invoice's own
 * document date. DeleteFull and Purge remove an invoice together with its query transactions and
 * its invoice/credit lines and headers, children before parents, with or without a data-server
 * transaction.
 */
using System;
using System.Globalization;
using System.Text;
using System.IO;

using SageL50Shell.Core;

using Obtaza.PrideLia.Franchise.PersistentObjects;

namespace Obtaza.PrideLia.Franchise.BusinessObjects
{
    /// <summary>
    /// Collection of FCSupplierInvoice items on the component's data server; its items come from
    /// the base Load, which each query method calls once.
    /// </summary>
    public class FCSupplierInvoices : PersistentFCSupplierInvoiceCollection<FCSupplierInvoice>
    {
        public FCSupplierInvoices() : base(Component.DataServer) { }

        /// <summary>
        /// Items created through AddNew get RowState Added, the DataRowState value for a row that
        /// is not yet in the table.
        /// </summary>
        protected override object AddNewCore()
        {
            FCSupplierInvoice invoice = (FCSupplierInvoice)base.AddNewCore();
            invoice.RowState = System.Data.DataRowState.Added;
            return invoice;
        }

        public bool LoadTop(int topCount)
        {
            string sqlText = "select top {0} * from {1} order by {2} desc";

            sqlText = String.Format(sqlText, topCount.ToString(), _tableName, FIELD_DocumentDate);

            return Load(PrepareTextCommand(sqlText));
        }

        /// <summary>
        /// Matches on the file name only: Path.GetFileName drops the directory, so a\b\inv1.csv and
        /// c\inv1.csv both look up inv1.csv; a null path yields null, which AddParameter binds as
        /// an empty string.
        /// </summary>
        public bool LoadByFileName(string filePath)
        {
            string sqlText = "select * from {0} where {1}=?";

            sqlText = String.Format(sqlText, _tableName, FIELD_FileName);

            var command = PrepareTextCommand(sqlText);
            AddParameter(command, Path.GetFileName(filePath));

            return Load(command);
        }

        /// <summary>
        /// Exact match on the document number; a null number is bound as an empty string by
        /// AddParameter.
        /// </summary>
        public bool LoadByDocumentNumber(string documentNumber)
        {
            string sqlText = "select * from {0} where {1}=?";

            sqlText = String.Format(sqlText, _tableName, FIELD_DocumentNumber);

            var command = PrepareTextCommand(sqlText);
            AddParameter(command, documentNumber);

            return Load(command);
        }

        /// <summary>
        /// Returns invoices that have at least one pending or posted invoice/credit row dated
        /// inside the range, with both ends included by between. The union of the two selects also
        /// drops an invoice found in both tables, and distinct drops repeats within each half when
        /// an invoice has several rows in range.
        /// </summary>
        public bool Load(DateTime dateFrom, DateTime dateTo, string documentNumber)
        {
            StringBuilder sbSQL = new System.Text.StringBuilder();

            sbSQL.AppendLine("select distinct b.*");
            sbSQL.AppendLine(string.Format("from {0} a, {1} b", TABLE_FCPendInvoiceCredit, TABLE_FCSupplierInvoice));
            sbSQL.AppendLine(string.Format("where a.{0} = b.{0}", FCPendInvoiceCredit.FIELD_SupplierInvoiceID));

            // The document-number filter is a contains match, because the bound value is wrapped
            // in % on both sides further down.
            if (!string.IsNullOrEmpty(documentNumber))
            {
                sbSQL.AppendLine(string.Format("and b.{0} like ?", FCSupplierInvoice.FIELD_DocumentNumber));
            }

            // Dates are written as #MM/dd/yyyy# literals using the invariant culture, so the month
            // always comes before the day whatever the machine's locale; only the date part of
            // each bound is written.
            sbSQL.AppendLine(string.Format("and a.{0} between #{1}# and #{2}#", FCPendInvoiceCredit.FIELD_DocumentDate, dateFrom.ToString("MM/dd/yyyy", CultureInfo.InvariantCulture), dateTo.ToString("MM/dd/yyyy", CultureInfo.InvariantCulture)));
            // The second half repeats the same filters against the posted invoice/credit table.
            sbSQL.AppendLine("union");
            sbSQL.AppendLine("select distinct b.*");
            sbSQL.AppendLine(string.Format("from {0} a, {1} b", TABLE_FCPostInvoiceCredit, TABLE_FCSupplierInvoice));
            sbSQL.AppendLine(string.Format("where a.{0} = b.{0}", FCPendInvoiceCredit.FIELD_SupplierInvoiceID));

            if (!string.IsNullOrEmpty(documentNumber))
            {
                sbSQL.AppendLine(string.Format("and b.{0} like ?", FCSupplierInvoice.FIELD_DocumentNumber));
            }
            sbSQL.AppendLine(string.Format("and a.{0} between #{1}# and #{2}#", FCPendInvoiceCredit.FIELD_DocumentDate, dateFrom.ToString("MM/dd/yyyy", CultureInfo.InvariantCulture), dateTo.ToString("MM/dd/yyyy", CultureInfo.InvariantCulture)));

            // This order by applies to the whole union result.
            sbSQL.AppendLine(string.Format("order by b.{0} desc", FCSupplierInvoice.FIELD_DocumentDate));

            var command = PrepareTextCommand(sbSQL.ToString());
            // OleDb ? markers are positional, so the same pattern is added twice, once for each
            // half of the union, in the order the markers appear; this must stay in step with the
            // two conditional "like ?" lines above. For example, " 0042 " is trimmed and bound as
            // "%0042%".
            if (!string.IsNullOrEmpty(documentNumber))
            {
                AddParameter(command, "%" + documentNumber.Trim() + "%");
                AddParameter(command, "%" + documentNumber.Trim() + "%");
            }

            return Load(command);
        }

        /// <summary>
        /// Same as the four-argument overload, with partially posted invoices kept.
        /// </summary>
        public bool LoadPending(DateTime dateFrom, DateTime dateTo, string documentNumber)
        {
            return LoadPending(dateFrom, dateTo, documentNumber, false);
        }

        /// <summary>
        /// Returns invoices with a pending invoice/credit row dated in the range. With
        /// excludePartiallyPosted, only invoices whose posted status is NotPosted (0) remain, so
        /// PartiallyPosted (1) and Posted (2) ones are dropped.
        /// </summary>
        public bool LoadPending(DateTime dateFrom, DateTime dateTo, string documentNumber, bool excludePartiallyPosted)
        {
            StringBuilder sbSQL = new System.Text.StringBuilder();

            sbSQL.AppendLine("select distinct b.*");
            sbSQL.AppendLine(string.Format("from {0} a, {1} b", TABLE_FCPendInvoiceCredit, TABLE_FCSupplierInvoice));
            sbSQL.AppendLine(string.Format("where a.{0} = b.{0}", FCPendInvoiceCredit.FIELD_SupplierInvoiceID));
            sbSQL.AppendLine(string.Format("and a.{0} between #{1}# and #{2}#", FCPendInvoiceCredit.FIELD_DocumentDate, dateFrom.ToString("MM/dd/yyyy", CultureInfo.InvariantCulture), dateTo.ToString("MM/dd/yyyy", CultureInfo.InvariantCulture)));
            if (!string.IsNullOrEmpty(documentNumber))
            {
                sbSQL.AppendLine(string.Format("and b.{0} like ?", FCSupplierInvoice.FIELD_DocumentNumber));
            }

            if (excludePartiallyPosted)
            {
                sbSQL.AppendLine(string.Format("and b.{0} = {1}", FCSupplierInvoice.FIELD_PostedStatusID, (int)DocumentPostedStatusEnum.NotPosted));
            }
            sbSQL.AppendLine(string.Format("order by b.{0} desc", FCSupplierInvoice.FIELD_DocumentDate));

            var command = PrepareTextCommand(sbSQL.ToString());
            // This query has a single ? marker, so it gets one parameter.
            if (!string.IsNullOrEmpty(documentNumber))
            {
                AddParameter(command, "%" + documentNumber.Trim() + "%");
            }
            return Load(command);
        }

        /// <summary>
        /// Returns invoices with a posted invoice/credit row dated in the range, with the optional
        /// contains filter on the document number; one ? marker means one parameter.
        /// </summary>
        public bool LoadPosted(DateTime dateFrom, DateTime dateTo, string documentNumber)
        {
            StringBuilder sbSQL = new System.Text.StringBuilder();

            sbSQL.AppendLine("select distinct b.*");
            sbSQL.AppendLine(string.Format("from {0} a, {1} b", TABLE_FCPostInvoiceCredit, TABLE_FCSupplierInvoice));
            sbSQL.AppendLine(string.Format("where a.{0} = b.{0}", FCPostInvoiceCredit.FIELD_SupplierInvoiceID));
            sbSQL.AppendLine(string.Format("and a.{0} between #{1}# and #{2}#", FCPostInvoiceCredit.FIELD_DocumentDate, dateFrom.ToString("MM/dd/yyyy", CultureInfo.InvariantCulture), dateTo.ToString("MM/dd/yyyy", CultureInfo.InvariantCulture)));
            if (!string.IsNullOrEmpty(documentNumber))
            {
                sbSQL.AppendLine(string.Format("and b.{0} like ?", FCPostInvoiceCredit.FIELD_DocumentNumber));
            }
            sbSQL.AppendLine(string.Format("order by b.{0} desc", FCSupplierInvoice.FIELD_DocumentDate));

            var command = PrepareTextCommand(sbSQL.ToString());
            if (!string.IsNullOrEmpty(documentNumber))
            {
                AddParameter(command, "%" + documentNumber.Trim() + "%");
            }
            return Load(command);
        }

        /// <summary>
        /// Loads by primary key into a fresh collection and returns its first item, or null when
        /// Load reports nothing found.
        /// </summary>
        public static FCSupplierInvoice Fetch(int supplierInvoiceID)
        {
            FCSupplierInvoices collection = new FCSupplierInvoices();

            if (collection.Load(supplierInvoiceID))
                return collection.First;
            else
                return null;
        }

        /// <summary>
        /// Counts the pending invoice/credit rows that still point at this invoice; the id is
        /// written into the text, and the count comes back through
        /// ComponentManager.ExecuteScalarAsInt.
        /// </summary>
        public static int CountPending(int supplierInvoiceID)
        {
            string sqlText = string.Format("select count(*) from {0} where {1}={2}", TABLE_FCPendInvoiceCredit, FCPendInvoiceCredit.FIELD_SupplierInvoiceID, supplierInvoiceID);

            return Obtaza.PrideLia.ComponentManager.ExecuteScalarAsInt(Obtaza.PrideLia.ComponentManager.PrepareSPCommand(sqlText));
        }

        /// <summary>
        /// Passes true for both flags: the posted-side deletes run as well, and no transaction is
        /// begun, committed or rolled back here.
        /// </summary>
        public void Purge(int supplierInvoiceID)
        {
            DeleteFull(supplierInvoiceID, PURGE_MODE, NO_TRANSACTION);
        }

        /// <summary>
        /// Passes false for both flags: only the pending-side rows, the query transactions and the
        /// invoice are deleted, all inside a data-server transaction.
        /// </summary>
        public void DeleteFull(int supplierInvoiceID)
        {
            DeleteFull(supplierInvoiceID, NOT_PURGE_MODE, USE_TRANSACTION);
        }
        
        /// <summary>
        /// fromPosted adds the posted lines, posted headers and posting rows to the deletes;
        /// doNOTUseTransaction true means the method opens no transaction of its own. The order
        /// runs from query transaction lines, query transactions, pending lines and pending
        /// headers, through the posted-side rows, to the invoice row last.
        /// </summary>
        private void DeleteFull(int supplierInvoiceID, bool fromPosted, bool doNOTUseTransaction)
        {
            try
            {
                // Lines are found through their parent query transaction by a join on its key, so
                // they must be deleted before the query transactions themselves.
                string sqlDeleteQueryTransactionLines = string.Format("delete a.* from {0} a, {1} b where a.{2}=b.{2} and b.{3}={4}", TABLE_FCQueryTransactionLine, TABLE_FCQueryTransaction, FCQueryTransaction.PK_NAME, FCQueryTransaction.FIELD_SupplierInvoiceID, supplierInvoiceID);
                string sqlDeleteQueryTransactions = string.Format("delete from {0} where {1}={2}", TABLE_FCQueryTransaction, FCQueryTransaction.FIELD_SupplierInvoiceID, supplierInvoiceID);
                // Template shared by pending and posted lines: a is the invoice, b the header and
                // c the lines, so lines are reached through their header, which is why they are
                // deleted before headers. The copy is taken before formatting, so the posted
                // variant can fill the same placeholders with the posted tables.
                string sqlDeletePendLines = "delete c.* from {0} a, {1} b, {2} c where a.{3}=b.{3} and b.{4}=c.{4} and a.{3}={5}";
                string sqlDeletePendLinesFromPost = sqlDeletePendLines;
                sqlDeletePendLines = string.Format(sqlDeletePendLines,  TABLE_FCSupplierInvoice, TABLE_FCPendInvoiceCredit, TABLE_FCPendInvoiceCreditLine, FCSupplierInvoice.PK_NAME, FCPendInvoiceCreditLine.FIELD_InvoiceCreditID,  supplierInvoiceID);
                
                // Headers use the same copy-before-format pattern: b rows joined to the invoice on
                // its key.
                string sqlDeletePendHeaders = "delete b.* from {0} a, {1} b where a.{2}=b.{2} and a.{2}={3}";
                string sqlDeletePendHeadersFromPost = sqlDeletePendHeaders;
                sqlDeletePendHeaders = string.Format(sqlDeletePendHeaders, TABLE_FCSupplierInvoice, TABLE_FCPendInvoiceCredit, FCSupplierInvoice.PK_NAME, supplierInvoiceID);

                // Left unformatted unless fromPosted, in which case it targets the posting table
                // joined on the supplier invoice id.
                string sqlDeletePostHeaders = "delete b.* from {0} a, {1} b where a.{2}=b.{2} and a.{2}={3}";
                
                if (fromPosted)
                {
                    sqlDeletePendLinesFromPost = string.Format(sqlDeletePendLinesFromPost, TABLE_FCSupplierInvoice, TABLE_FCPostInvoiceCredit, TABLE_FCPostInvoiceCreditLine, FCSupplierInvoice.PK_NAME, FCPostInvoiceCreditLine.FIELD_InvoiceCreditID, supplierInvoiceID);
                    sqlDeletePendHeadersFromPost = string.Format(sqlDeletePendHeadersFromPost, TABLE_FCSupplierInvoice, TABLE_FCPostInvoiceCredit, FCSupplierInvoice.PK_NAME, supplierInvoiceID);
                    sqlDeletePostHeaders = string.Format(sqlDeletePostHeaders, TABLE_FCSupplierInvoice, TABLE_FCSupplierInvoicePosting, FCPostInvoiceCredit.FIELD_SupplierInvoiceID, supplierInvoiceID);
                }

                // The invoice row itself, deleted last, after everything that references it.
                string sqlDelete = "delete from {0} where {1}={2}";
                sqlDelete = string.Format(sqlDelete, _tableName, PK_NAME, supplierInvoiceID.ToString());

                if (!doNOTUseTransaction)
                    Component.DataServer.BeginTransaction();

                System.Data.OleDb.OleDbCommand deleteCommandQT = (System.Data.OleDb.OleDbCommand)PrepareTextCommand(sqlDeleteQueryTransactionLines);
                System.Data.OleDb.OleDbCommand deleteCommandQTH = (System.Data.OleDb.OleDbCommand)PrepareTextCommand(sqlDeleteQueryTransactions);
                System.Data.OleDb.OleDbCommand deleteCommandPL = (System.Data.OleDb.OleDbCommand)PrepareTextCommand(sqlDeletePendLines);
                System.Data.OleDb.OleDbCommand deleteCommandPH = (System.Data.OleDb.OleDbCommand)PrepareTextCommand(sqlDeletePendHeaders);
                System.Data.OleDb.OleDbCommand deleteCommandSI = (System.Data.OleDb.OleDbCommand)PrepareTextCommand(sqlDelete);

                deleteCommandQT.ExecuteNonQuery();
                deleteCommandQTH.ExecuteNonQuery();
                deleteCommandPL.ExecuteNonQuery();
                deleteCommandPH.ExecuteNonQuery();

                // deleteCommandPL is reused for the posted lines; posted lines, posted headers and
                // posting rows are deleted in that order.
                if (fromPosted)
                {
                    deleteCommandPL = (System.Data.OleDb.OleDbCommand)PrepareTextCommand(sqlDeletePendLinesFromPost);
                    System.Data.OleDb.OleDbCommand deletePostLineCommand = (System.Data.OleDb.OleDbCommand)PrepareTextCommand(sqlDeletePendHeadersFromPost);

                    deleteCommandPL.ExecuteNonQuery();
                    deletePostLineCommand.ExecuteNonQuery();
                    ((System.Data.OleDb.OleDbCommand)PrepareTextCommand(sqlDeletePostHeaders)).ExecuteNonQuery();
                }

                deleteCommandSI.ExecuteNonQuery();

                // Commits only after the invoice delete succeeds; any exception before that point
                // goes to the catch.
                if (!doNOTUseTransaction)
                    Component.DataServer.Commit();
            }
            catch (Exception ex)
            {
                // Rolls back only a transaction that this call began, then rethrows to the caller.
                if (!doNOTUseTransaction)
                    Component.DataServer.Rollback();

                throw ex;
            }
        }

        /// <summary>
        /// Appends a positional parameter with the given value; null becomes an empty string, so
        /// the query compares against '' rather than NULL.
        /// </summary>
        private static void AddParameter(object command, object value)
        {
            System.Data.IDbCommand dbCommand = (System.Data.IDbCommand)command;
            System.Data.IDbDataParameter parameter = dbCommand.CreateParameter();
            parameter.Value = value ?? string.Empty;
            dbCommand.Parameters.Add(parameter);
        }

        /// <summary>
        /// Values for the fromPosted argument of the private DeleteFull.
        /// </summary>
        private static bool PURGE_MODE = true;
        private static bool NOT_PURGE_MODE = false;

        /// <summary>
        /// Values for its doNOTUseTransaction argument, where true means no transaction:
        /// NO_TRANSACTION is true and USE_TRANSACTION is false.
        /// </summary>
        private static bool NO_TRANSACTION = true;
        private static bool USE_TRANSACTION = false; 
    }
}
