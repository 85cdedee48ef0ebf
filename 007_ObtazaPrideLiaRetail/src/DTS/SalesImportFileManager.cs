/*
 * Imports one shop's daily retail figures from a CSV file into pending transactions. When cash
 * lodgements are split, it also attaches lodgement splits read from a second cash CSV. The
 * constructor loads the retail parameters and the transaction type links, using the supplied
 * connection or else the default data server. The overridden hooks run in this order:
 * InitializeFileReading checks that every link's columns exist, ReadLine builds one in-memory
 * transaction per link for each qualifying date, and FinalizeFileReading saves them inside one
 * database transaction. Errors, warnings and the list of failed dates are shared across these
 * steps, so transactions built for a failed date are never saved.
 */
namespace Obtaza.PrideLia.Retail.DTS
{
    using System;
    using System.Data;
    using Obtaza.PrideLia.DTS;
    using Obtaza.Data.Core;
    using Obtaza.PrideLia.Resources;
    using System.Collections.Generic;
    using Obtaza.PrideLia.Retail.BusinessObjects;
    using SageL50Shell.Core;
    using Obtaza.PrideLia.BusinessObjects;

    public class SalesImportFileManager : CSVImportFileManagerBase
    {
        #region Fields
        /// <summary>
        /// True only when the caller passed a connection. A silent import suppresses most skip
        /// warnings, does not throw when nothing was read, and does not archive the cash file after
        /// saving.
        /// </summary>
        private Boolean _isSilentImport;
        private RCParameter _parameterInfo;

        private OleDbServerConnection _connection;
        private SysShop _shop;
        private DateTime _fromDate;
        private DateTime _toDate;
        private RCTransactionTypeLinks _tranLinks;
        private RCPendingTransactions _transactions;
        private String _cashFileName;
        private DataView _cashFileDataView;
        /// <summary>
        /// Dates on which building any link's transaction failed. FinalizeFileReading skips every
        /// transaction carrying one of these dates, so the other links for that day are not saved
        /// either.
        /// </summary>
        private List<DateTime> _datesWithErrors;
        private ProcessErrors _errors;
        private ProcessWarnings _warnings;
        /// <summary>
        /// Counts transactions actually saved in FinalizeFileReading, not those built by ReadLine.
        /// </summary>
        private Int32 _importedTransactionCount;
        /// <summary>
        /// Counts rows whose transactions were built for every link without error.
        /// </summary>
        private Int32 _daysImported;
        #endregion

        #region Properties
        /// <summary>
        /// Created lazily, although the constructor already creates both collections.
        /// </summary>
        public ProcessErrors Errors
        {
            get
            {
                if (this._errors == null)
                {
                    this._errors = new ProcessErrors();
                }

                return this._errors;
            }
        }
        
        public ProcessWarnings Warnings
        {
            get
            {
                if (this._warnings == null)
                {
                    this._warnings = new ProcessWarnings();
                }

                return this._warnings;
            }
        }
        
        public Int32 ImportedTransactionCount
        {
            get { return this._importedTransactionCount; }
        }

        public Int32 ImportedDaysCount
        {
            get { return this._daysImported; }
        }
        #endregion

        #region Constructors
        //Public constructors
        public SalesImportFileManager(String filePath, String cashFilePath, SysShop shop, DateTime fromDate, DateTime toDate, OleDbServerConnection connection)
            : base(filePath, 0, true, ComponentManager.ParameterInfo.ArchivePath)
        {
            // A shop is required because every pending transaction and the already-imported check
            // use its ShopID.
            if (shop == null)
            {
                throw new Exception("No Restaurant has been specified!");
            }
            
            this._shop = shop;
            this._fromDate = fromDate;
            this._toDate = toDate;
            this._cashFileName = cashFilePath;
            // A silent import is defined purely by whether a connection was supplied; without one,
            // the default data server is used.
            this._isSilentImport = connection != null;

            this._datesWithErrors = new List<DateTime>();
            this._connection = connection;
            if (this._connection == null)
            {
                this._connection = Component.DataServer;
            }

            // Parameters load through the supplied connection when there is one, and the first
            // record is taken as the retail settings.
            if (connection == null)
            {
                RCParameters parameters = new RCParameters();
                parameters.Load();
                this._parameterInfo = parameters.First;
            }
            else
            {
                RCParameters parameters = new RCParameters(connection);
                parameters.Load();
                this._parameterInfo = parameters.First;
            }

            // The cash file's existence is checked here, up front, because LoadSplits only reads
            // it later, on the first cash row.
            if (this._parameterInfo.SplitCashLodgement && !System.IO.File.Exists(cashFilePath))
            {
                throw new Exception(String.Format("Cash file [{0}] not found!", System.IO.Path.GetFileName(this._cashFileName)));
            }

            // MinValue means no end date was given, so the end defaults to yesterday. For example,
            // a run on 10 March imports up to 9 March, which matches ReadLine never importing
            // today.
            if (this._toDate == DateTime.MinValue)
            {
                this._toDate = DateTime.Today.AddDays(-1);
            }

            if (connection == null)
            {
                this._tranLinks = new RCTransactionTypeLinks();
            }
            else
            {
                this._tranLinks = new RCTransactionTypeLinks(connection);
            }

            // Without links ReadLine would build no transactions, so the import stops here with an
            // instruction to configure them.
            if (!this._tranLinks.Load())
            {
                throw new Exception("No Transaction Type Links are set on the system, please set the transaction type links on the Retail Setting screen and run the import again");
            }

            this._errors = new ProcessErrors();
            this._warnings = new ProcessWarnings();
            if (connection == null)
            {
                this._transactions = new RCPendingTransactions();
            }
            else
            {
                this._transactions = new RCPendingTransactions(connection);
            }
        }
        #endregion

        #region Csv File Import Methods
        protected override bool InitializeFileReading()
        {
            // Counters reset so that each read starts from zero.
            this._daysImported = 0;
            this._importedTransactionCount = 0;

            //make sure the transaction has columns defined
            foreach (RCTransactionTypeLink tranLink in this._tranLinks)
            {
                // Every link is checked rather than stopping at the first failure, so all missing
                // columns are reported in one pass.
                tranLink.AssignParallelConnection(this._connection);
                if (!this.ValidateColumnExists(tranLink))
                {
                    this._hasLoadingErrors = true;
                }
            }

            return !this._hasLoadingErrors;
        }

        protected override bool FinalizeFileReading()
        {
            try
            {
                // An interactive import with nothing to save throws, and the outer catch turns
                // that into an error and a false result. A silent import only warns and goes on to
                // commit an empty batch.
                if (!this._isSilentImport)
                {
                    if (this._transactions.Count == 0)
                    {
                        throw new Exception("No Transactions imported!");
                    }
                }
                else if (this._transactions.Count == 0)
                {
                    this.Warnings.Add(new ProcessWarning(0, "Files did not contain any new data"));
                }

                ////save the transactions
                this._connection.BeginTransaction();
                // All saves share the one database transaction begun above.
                foreach (RCPendingTransaction tran in this._transactions)
                {
                    try
                    {
                        if (this._datesWithErrors.Contains(tran.TransactionDate))
                        {
                            continue;
                        }

                        tran.Update();
                        tran.UpdateSplits(true);
                        this._importedTransactionCount++;
                    }
                     catch(Exception ex)
                    {
                        // A failed save is recorded and the loop continues. The commit still runs,
                        // so the other transactions are kept.
                        this._hasLoadingErrors = true;
                        this._errors.Add(new ProcessError(0, String.Format("Unexpected error occurred while saving {0} for {1}", tran.TransactionTypeLink.Description, tran.TransactionDate.ToString("dd/MM/yyyy")), ex));
                    }
                }

                this._connection.Commit();

                // Only an interactive, error-free import archives the cash file here;
                // MoveFilesToArchive moves both files.
                if (!this._isSilentImport && !this._hasLoadingErrors)
                {
                    this.MoveFileToArchive(this._cashFileName);
                }

                return !this._hasLoadingErrors;
            }
            catch (Exception ex)
            {
                // Any exception outside the per-transaction loop, including the empty interactive
                // import, rolls back the whole batch.
                this._connection.Rollback();
                this._errors.Add(new ProcessError(0, "Unexpected error occurred while finalizing import!", ex));
                return false;
            }
        }

        /// <summary>
        /// Returns false only for an invalid date or a failed link. Skipped rows return true, so a
        /// skip is never treated as a read error. Row numbers in messages are the row's one-based
        /// position in the loaded table.
        /// </summary>
        protected override Boolean ReadLine(DataRow row)
        {
            Boolean errorOccured = false;

            ////Check for valid dates
            DateTime? transactionDate = this.ParseDate(row["ICADAY"].ToString().Trim());
            // ICADAY must hold an eight-digit yyyyMMdd value; anything else is an error for the
            // row.
            if (!transactionDate.HasValue)
            {
                this._errors.Add(new ProcessError(this._fileContent.Rows.IndexOf(row) + 1, String.Format("Invalid Date [{0}]", row["ICADAY"].ToString().Trim()), null));
                return false;
            }
          
            //Sage v25 Retail has a bug where for the current day incorrect totals may be recorded. Skip such days.
            if (transactionDate >= DateTime.Today)
            {
                // A row dated today is skipped without a message; only a future date produces a
                // warning, and only for an interactive import.
                if (transactionDate > DateTime.Today)
                {
                    if (!this._isSilentImport)
                    {
                        this._warnings.Add(new ProcessWarning(this._fileContent.Rows.IndexOf(row) + 1, String.Format("Transaction date is today or in the future [{0}]", transactionDate.ToString())));
                    }
                }

                return true;
            }

            // Demo Evening restaurant
            if (Obtaza.PrideLia.ComponentManager.ParameterInfo.IsDemo)
            {
                // In demo mode, a row whose ICAOFR value is null, DBNull or empty is skipped
                // whole, before any date-range check.
                if (row["ICAOFR"] == null)
                {
                    //No validation available. This demo company is not for Evening Restaurant
                    return true;
                }

                if (row["ICAOFR"].GetType() == typeof(DBNull))
                {
                    //No validation available. This demo company is not for Evening Restaurant
                    return true;
                }

                if (row["ICAOFR"].ToString() == String.Empty)
                {
                    //No validation available. This demo company is not for Evening Restaurant
                    return true;
                }
            }

            //Make sure this date is in the required period
            if (transactionDate < this._fromDate || transactionDate > this._toDate)
            {
                // Both bounds are inclusive. With a range of 1 to 31 March, a row dated 31 March
                // is kept and one dated 1 April is skipped.
                return true;
            }

            // Rows before the retail settings' start date are skipped, and a warning is given only
            // for an interactive import.
            if (transactionDate < this._parameterInfo.StartDate)
            {
                if (!this._isSilentImport)
                {
                    this._warnings.Add(new ProcessWarning(this._fileContent.Rows.IndexOf(row) + 1, String.Format("Data for {0} was skipped as it is earlier than the starting date specified on retail settings", Convert.ToDateTime(transactionDate).ToString("dd/MM/yyyy"))));
                }

                return true;
            }

            //make sure we don;t have this data already imported
            Boolean exists = TransactionManager.DataAlreadyImported(this._shop.ShopID, Convert.ToDateTime(transactionDate), (System.Data.OleDb.OleDbConnection)(object)this._connection.ActiveConnection);
            // The check is per shop and date, so rerunning over the same file does not duplicate a
            // day. The connection is cast through object to the OleDb type the check expects.
            if (exists)
            {
                if (!this._isSilentImport)
                {
                    this._warnings.Add(new ProcessWarning(this._fileContent.Rows.IndexOf(row) + 1, String.Format("Data for {0} was skipped as it has been already imported", Convert.ToDateTime(transactionDate).ToString("dd/MM/yyyy"))));
                }

                return true;
            }

            ////Create in memory transactions
            foreach (RCTransactionTypeLink tranLink in this._tranLinks)
            {
                // Every link is processed even after one fails, so each link's error is reported
                // and each link adds one transaction for the date.
                if (!this.AppendPendingTransaction(transactionDate, tranLink, row))
                {
                    errorOccured = true;
                }
            }

            // A day counts only when every link succeeded for it.
            if (!errorOccured)
            {
                this._daysImported++;
            }

            return !errorOccured;
        }

        /// <summary>
        /// The transaction is added to the collection before being filled and is removed again on
        /// failure. Transactions already built for the same date by other links stay in the
        /// collection, but are skipped at save time through _datesWithErrors.
        /// </summary>
        private Boolean AppendPendingTransaction(DateTime? transactionDate, RCTransactionTypeLink tranLink, DataRow row)
        {
            RCPendingTransaction tran = this._transactions.AddNew();
            tran.AssignParallelConnection(this._connection);

            try
            {
                tran.ShopID = this._shop.ShopID;
                tran.TransactionDate = Convert.ToDateTime(transactionDate);
                tran.TransactionTypeLinkID = tranLink.TransactionTypeLinkID;
                
                // A blank cell reads as zero; a non-numeric cell throws into the catch below.
                tran.IntegrationValue = this.ConvertToDouble(row[tranLink.IntegrationCode]);
                if(!String.IsNullOrEmpty(tranLink.IntegrationCodeTax))
                {
                    tran.IntegrationTaxValue = this.ConvertToDouble(row[tranLink.IntegrationCodeTax]);
                }

                // For gross links, net is derived by subtracting tax and rounding to two places.
                // For example, a gross value of 120.00 with 20.00 tax gives 100.00 net.
                if (tranLink.IsGrossValue)
                {
                    tran.IntegrationValue -= tran.IntegrationTaxValue;
                    tran.IntegrationValue = Math.Round(tran.IntegrationValue, 2);
                }
                
                // Sales links fill the net and tax sales values; every other type fills only the
                // receipt value.
                if (tranLink.TransactionTypeInfo.TransactionType == TransactionTypeEnum.Sales)
                {
                    tran.SalesNetValue = tran.IntegrationValue;
                    tran.SalesTaxValue = tran.IntegrationTaxValue;
                }
                else
                {
                    tran.ReceiptValue = tran.IntegrationValue;
                }

                // Splits are attached only when the link's value column is the configured cash
                // integration code.
                if (ComponentManager.ParameterInfo.IsCashIntegrationCode(tranLink.IntegrationCode))
                {
                    //this is cash data thus record the cash lodgment splits too
                    this.LoadSplits(tran, row);
                }

                return true;
            }
            catch(Exception ex)
            {
                // The date is recorded once, however many of its links fail.
                if(!this._datesWithErrors.Contains(tran.TransactionDate))
                {
                    this._datesWithErrors.Add(tran.TransactionDate);
                }

                this._errors.Add(new ProcessError(this._fileContent.Rows.IndexOf(row) + 1, String.Format("Unexpected error occurred while getting {0} for {1}", tranLink.Description, Convert.ToDateTime(transactionDate).ToString("dd/MM/yyyy")), ex));
                this._transactions.Remove(tran);

                return false;
            }
        }

        private void LoadSplits(RCPendingTransaction tran, DataRow row)
        {
            // This reads the split flag from the global parameters, not from the instance's loaded
            // _parameterInfo.
            if (!ComponentManager.ParameterInfo.SplitCashLodgement)
            {
                return;
            }

            // The cash file is read once, on first need, and is reused for every later date
            // through the cached view.
            if (this._cashFileDataView == null)
            {
                CSVFileReader reader = new CSVFileReader(15);
                DataTable dtCashFile = reader.ReadFile(this._cashFileName, true, false);
                this._cashFileDataView = new DataView(dtCashFile);
            }

            // The filter selects rows for the transaction's date, in the file's yyyyMMdd form, and
            // in the configured cash currency. For example, 9 March 2024 becomes
            // DPTDAY='20240309'.
            this._cashFileDataView.RowFilter = String.Format("{0}='{1}' and {2}='{3}'", "DPTDAY", tran.TransactionDate.ToString("yyyyMMdd"), "DPTCUR", ComponentManager.ParameterInfo.CashIntegrationCurrency);
            
            foreach (DataRowView rowView in this._cashFileDataView)
            {
                //Excluded departments
                if (this.ConvertToDouble(rowView.Row["DPTDPT"]) == 0)
                {
                    continue;
                }

                Double amount = this.ConvertToDouble(rowView.Row["DPTAMT"]);
                // A zero-amount row gets no split.
                if (amount == 0)
                {
                    continue;
                }

                RCPendingLodegmentSplit split = tran.Splits.AddNew();

                // The reference joins the DPTCOD, DPTBNO and DPTUSR values with slashes.
                split.ReceiptReference = String.Format("{0}/{1}/{2}", rowView.Row["DPTCOD"].ToString(), rowView.Row["DPTBNO"].ToString(), rowView.Row["DPTUSR"].ToString());
                split.ReceiptValue = amount;
            }

            try
            {
                // A mismatch is recorded as an error only. It does not mark the date as failed or
                // change AppendPendingTransaction's result, so the transaction is still saved.
                tran.ValidateSplitsAmount();
            }
            catch (Exception ex)
            {
                this._errors.Add(new ProcessError(this._fileContent.Rows.IndexOf(row) + 1, String.Format("Data for: {0} Lodgements Splits Amount Error", tran.TransactionDate.ToString("dd/MM/yyyy")), ex));
            }
        }

        /// <summary>
        /// Sales links need their value column and, when a tax code is set, their tax column; other
        /// types need only the value column. Only the first missing column per link is reported.
        /// </summary>
        private Boolean ValidateColumnExists(RCTransactionTypeLink tranLink)
        {
            if (tranLink.TransactionTypeInfo.TransactionType == TransactionTypeEnum.Sales)
            {
                if (this._fileContent.Columns[tranLink.IntegrationCode] == null)
                {
                    this._errors.Add(new ProcessError(0, String.Format("No Column found on source line for [{0}] {1}", tranLink.IntegrationCode, tranLink.Description), null));
                    return false;
                }

                if (!String.IsNullOrEmpty(tranLink.IntegrationCodeTax))
                {
                    if (this._fileContent.Columns[tranLink.IntegrationCodeTax] == null)
                    {
                        this._errors.Add(new ProcessError(0, String.Format("No Tax Column found on source line for [{0}] {1}", tranLink.IntegrationCodeTax, tranLink.Description), null));
                        return false;
                    }
                }

                return true;
            }
            else
            {
                if (this._fileContent.Columns[tranLink.IntegrationCode] == null)
                {
                    this._errors.Add(new ProcessError(0, String.Format("No Column found on source line for [{0}] {1}", tranLink.IntegrationCode, tranLink.Description), null));
                    return false;
                }

                return true;
            }
        }
        
        #region Move Files To Archive
            
        /// <summary>
        /// Moves the sales file through the base method, then the cash file. Any exception is
        /// ignored, so if the first move throws, the cash file stays where it is.
        /// </summary>
        internal void MoveFilesToArchive()
        {
            try
            {
                this.MoveFileToArchive();
                this.MoveFileToArchive(this._cashFileName);
            }
            catch (Exception)
            {
            }
        }

        #endregion        
        #endregion

        #region Private util methods
        
        private Double ConvertToDouble(object value)
        {
            if (value == null)
            {
                return 0d;
            }
            
            if (String.IsNullOrEmpty(value.ToString().Trim()))
            {
                return 0d;
            }

            return Convert.ToDouble(value);
        }

        private DateTime? ParseDate(String dateValue)
        {
            // Only eight-character values are tried. For example, "2024315" is rejected here
            // before any parsing.
            if (dateValue.Length != 8)
            {
                return null;
            }

            DateTime value;

            // The value is reordered from yyyyMMdd into day/month/year text and parsed as
            // dd/MM/yyyy with the invariant culture. For example, "20240315" becomes "15/03/2024". A non-numeric or
            // impossible value fails TryParseExact and gives null.
            if (!DateTime.TryParseExact(String.Format("{0}/{1}/{2}", dateValue.Substring(6, 2), dateValue.Substring(4, 2), dateValue.Substring(0, 4)), "dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture, System.Globalization.DateTimeStyles.None, out value))
            {
                return null;
            }

            return value;
        }
        #endregion
    }
}
