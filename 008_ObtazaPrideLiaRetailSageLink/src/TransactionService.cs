using System;
using System.Data;

using Obtaza.PrideLia;
using Obtaza.PrideLia.Retail;
using Obtaza.PrideLia.Retail.PersistentObjects;
using Obtaza.PrideLia.Retail.BusinessObjects;
using Obtaza.PrideLia.SageLink;
using Obtaza.PrideLia.BusinessObjects;

using Obtaza.SageLink;
using Obtaza.SageLink.Collections;
using Obtaza.SageLink.ObjectStore;
using Obtaza.SageLink.ObjectStore.SalesLedger;


namespace Obtaza.PrideLia.Retail.SageLink
{
    using TransactionTypeEnum = global::Obtaza.SageLink.TransactionTypeEnum;

    public class TransactionService
    {
        #region Private Fields
        // This private field stores process errors
        // and can be exposed via the associated property
        private ProcessErrors _errors;
        #endregion

        #region Public Properties
        // Provides a property to expose list of 
        // error messages as a result of the process
        public ProcessErrors Errors
        {
            get
            {
                // The error list is created on first read, so callers never see null even before
                // any posting has run.
                if (_errors == null)
                {
                    _errors = new ProcessErrors();
                }
                return _errors;
            }
        }
        #endregion

        #region Public Methods
        /// <summary>
        /// Posts the pending transactions of the shop for each day between the dates.
        /// Returns true if no errors occurred otherwise false.
        /// </summary>
        /// <param name="shopID">Shop Primary Key</param>
        /// <returns></returns>
        public bool PostPendingTransaction(int shopID, DateTime fromDate, DateTime toDate)
        {
            // Errors are reset on every call, so the result and the Errors list describe only this
            // run.
            _errors = new ProcessErrors();
            DateTime transactionDate;

            // if from and to dates are minimum value
            // then we work out the from and to dates from the all pending transactions.
            if (fromDate == DateTime.MinValue || toDate == DateTime.MinValue)
            {
                // retrieve start and end dates for all pending transactions
                DataTable minMaxDates = TransactionManager.GetMinMaxPendingDates(shopID);

                // no data to post? just exit
                if (minMaxDates.Rows.Count == 0)
                {
                    // An empty result or a null first column both mean nothing is pending, and the
                    // caller receives an exception instead of a false result.
                    throw new Exception("There is no pending data to post!");
                }

                // check data
                if (minMaxDates.Rows[0][0].GetType() == typeof(System.DBNull))
                {
                    throw new Exception("There is no pending data to post!");
                }

                // from date
                if (fromDate == DateTime.MinValue)
                {
                    // Only the missing bound is filled in, so a caller may fix one end of the
                    // range and let the pending data supply the other.
                    fromDate = Convert.ToDateTime(minMaxDates.Rows[0][0]);
                }

                // to date
                if (toDate == DateTime.MinValue)
                {
                    // The second column is read as the latest pending date and is converted
                    // without a null check, so it is expected to be set whenever the first column
                    // is.
                    toDate = Convert.ToDateTime(minMaxDates.Rows[0][1]);
                }
            }

            // loop through pending transactions from start date to end date
            // and post them all in SageLink
            for (transactionDate = fromDate; transactionDate <= toDate; transactionDate = transactionDate.AddDays(1.0))
            {
                // used to store all sage transactions in the list of collections
                // this collection stores the data to load into sage
                DataRecordCollection sageTransactions = new DataRecordCollection();

                // the datatables used to store all transactions till summary and
                // tender summary aka payments
                DataTable receiptSummary = null;
                // Both tables stay null when validation fails, and that day is then skipped
                // entirely and left unposted.
                DataTable paymentSummary = null;

                // get transaction and payment summaries for selected shop and specified date.
                // It calculates the the summary per lodgements and its integration codes
                if (GetAndValidateReceiptsSumaryes(shopID, transactionDate, out receiptSummary, out paymentSummary))
                {
                    // populates sage links form specified transaction date and shop
                    PopulateSageLinkInvoice(shopID, transactionDate, sageTransactions);

                    // populates sage links form specified transaction date and shop
                    PopulateSageLinkCredits(shopID, transactionDate, sageTransactions);

                    // populates sage links form specified transaction date and shop.
                    // populate sage transactions ordered as receipts and then payments
                    PopulateSageLinkReceipt(transactionDate, receiptSummary, sageTransactions, false);
                    // Receipts are added before payments so the collection keeps that order when
                    // it is imported.
                    PopulateSageLinkReceipt(transactionDate, paymentSummary, sageTransactions, true);

                    // populates sage links form specified transaction date and shop
                    PopulateSageLinkTillDifference(shopID, transactionDate, sageTransactions, false);
                    // Invoice-type till differences are added before credit-type ones, each as its
                    // own transaction.
                    PopulateSageLinkTillDifference(shopID, transactionDate, sageTransactions, true);

                    // References are cut to 30 characters after all records are built, so every
                    // transaction type gets the same limit, whatever reference format it was built
                    // with.
                    foreach (TransactionRecord transaction in sageTransactions)
                    {
                        // For example, a 42-character reference such as "Restaurant [X] (...)"
                        // keeps only its first 30 characters.
                        if (transaction.TransactionReference.Length > 30)
                        {
                            transaction.TransactionReference = transaction.TransactionReference.Substring(0, 30);
                        }
                    }

                    // if there is for transactions then we validate and post them in SageLink
                    if (sageTransactions.Count > 0)
                    {
                        // A day that fails validation is reported but not stamped, so it stays
                        // pending for the next run.
                        ValidateAndPostTransactions(shopID, transactionDate, sageTransactions);
                    }
                    else
                    {
                        // A day with nothing to send is still stamped 999 so it no longer appears
                        // as pending.
                        TransactionManager.Post(shopID, transactionDate, 999);
                    }
                }
            }

            // return true if there are no errors.
            return _errors.Count == 0;
        }
        #endregion

        #region Private Methods

        /// <summary>
        /// Validation runs over the whole day first, so no record of a day is imported when any
        /// record of that day is invalid.
        /// </summary>
        private void ValidateAndPostTransactions(int shopID, DateTime processingDate, DataRecordCollection sageLinkTransactions)
        {
            // validates sage transactions
            if (!ValidateTransactions(sageLinkTransactions))
            {
                // no posting and adding transaction errors to the transaction manager
                _errors.Add(
                    new ProcessError(
                        processingDate.ToString("dd/MM/yyyy"),
                        sageLinkTransactions.GetExceptions(),
                        null
                        )
                    );
            }
            else
            {
                // if posting is done then we stamp the transaction flag as 999
                // which means sucessful posting if no then we stamp it
                // with minus one which means that there was a posting error.
                if (PostTransactions(sageLinkTransactions))
                {
                    // Stamping happens only after the import has returned without errors in the
                    // collection.
                    TransactionManager.Post(shopID, processingDate, 999);
                }
                else
                {
                    // The -1 stamp is written before the error is recorded, so the day is marked
                    // failed even if reporting fails later.
                    TransactionManager.Post(shopID, processingDate, -1);
                    // add error
                    _errors.Add(
                        new ProcessError(
                            processingDate.ToString("dd/MM/yyyy"),
                            sageLinkTransactions.GetExceptions(),
                            null
                            )
                        );
                }
            }
        }

        /// <summary>
        /// Validates the sagelink transaction collectio based on the current sagelink parameter settings
        /// If any transactions fail the validation then false is returned and the collection.Exceptions property
        /// is populated with details of the failed transacatin
        /// </summary>
        /// <param name="sageLinkTransactions">Sagelink transaction collection</param>
        /// <returns>true if all transactions "are" valid, else false</returns>
        private bool ValidateTransactions(DataRecordCollection sageLinkTransactions)
        {
            // Create a new SalesLedgerService
            SalesLedgerService service = new SalesLedgerService(null);
            // Validation and import use the same settings, so a collection that validates is
            // checked under the rules the import applies.
            service.EnableLogging = false;
            service.EnableRaisingEvents = false;
            service.ForceTaxValue = true;
            service.ProcessAsBatch = false;

            // Basic validation - checks have been performed
            service.ValidateDataCollection(sageLinkTransactions);

            // The result is read from the collection's own error state, which the service fills
            // in, not from a return value.
            return !sageLinkTransactions.HasErrors;
        }

        /// <summary>
        /// Imports the sagelink transaction collection based on the current sagelink parameter settings
        /// If any transactions fail the import then false is returned and the collection.Exceptions property
        /// is populated with details of the failed transacatin
        /// If all transactions are valid then the collection is imported into sagelink
        /// </summary>
        /// <param name="sageLinkTransactions">Sagelink transaction collection</param>
        /// <returns>True, if all the transaction "are" successfully posted, else false</returns>
        private bool PostTransactions(DataRecordCollection sageLinkTransactions)
        {
            // Create sage link service
            SalesLedgerService service = new SalesLedgerService(null);
            service.EnableLogging = false;
            service.EnableRaisingEvents = false;
            service.ForceTaxValue = true;
            service.ProcessAsBatch = false;

            // Perform transaction import
            service.ImportTransactions(sageLinkTransactions);

            // A false result can follow a partial import, because the collection reports errors
            // per record.
            return !sageLinkTransactions.HasErrors;
        }

        /// <summary>
        /// The splits are checked here only for the exceptions they throw; the returned splits are
        /// discarded and loaded again when the receipts are built.
        /// </summary>
        private bool GetAndValidateReceiptsSumaryes(int shopID, DateTime processingDate,
            out DataTable receipts, out DataTable payments)
        {
            try
            {
                // Receipts are checked before payments, so a receipt mismatch stops the day before
                // payments are read.
                receipts = TransactionManager.SelectPostingData_ReceiptSummary(shopID, processingDate);
                foreach (DataRow transaction in receipts.Rows)
                {
                    GetLodgementsSplits(transaction, processingDate);
                }

                payments = TransactionManager.SelectPostingData_PaymentSummary(shopID, processingDate);
                foreach (DataRow transaction in payments.Rows)
                {
                    GetLodgementsSplits(transaction, processingDate);
                }

                // True means every cash lodgement split total matched its receipt or payment value
                // within 0.01.
                return true;
            }
            catch(Exception E)
            {
                // The out parameters must be assigned on this path; null tells the caller not to
                // build anything for this day.
                receipts = null;
                payments = null;

                // the 'split miss-match' means a restaurant split somehow was duplicated
                // or is not properly mapped in retail and therefore no imports must be done.
                // Retail must be informed about this split miss-match
                _errors.Add(
                    new ProcessError(
                        processingDate.ToString("dd/MM/yyyy"),
                        E.Message,
                        new Exception("Review the lodgements splits for the specified restaurant and day and fix the miss-match. Then post the " +
                        "Transactions again.")
                        )
                    );
                // Any exception from the data access is also caught here and reported as a split
                // problem for the day.
                return false;
            }
        }

        private string BuildNarrative(DataRow detail)
        {
            // A shop ID of 0 leaves the narrative without the restaurant prefix.
            return BuildNarrative(detail, 0);
        }

        private string BuildNarrative(DataRow detail, int shopID)
        {
            // Trim removes the leading space left when the narrative prefix is empty.
            string narrative = string.Format("{0} {1}",
                Retail.ComponentManager.ParameterInfo.NarrativePrefix, detail["Description"].ToString()).Trim();

            if (shopID > 0)
            {
                SysShop shop = SysShops.Fetch(shopID);
                // The restaurant prefix is added before truncation, so a long description loses
                // its tail, not the shop code.
                narrative = string.Format("Restaurant [{0}] {1}", shop.ShopCode, narrative);
            }

            // Sage restricts narrative length to 60 
            if (narrative.Length > 60)
            {
                // For example, a 75-character narrative keeps its first 60 characters.
                narrative = narrative.Substring(0, 60);
            }
            return narrative;
        }


        private void PopulateSageLinkInvoice(int shopID, DateTime transactionDate, DataRecordCollection sageLinkTransactions)
        {
            TransactionRecord invoice = new TransactionRecord();
            // The sales, credit, receipt and till transactions all post to the single customer
            // account from the parameters.
            invoice.CustomerAccountNumber = Retail.ComponentManager.ParameterInfo.CustomerAccountNumber;
            invoice.TransactionReference = "Shops (Sales)";
            invoice.TransactionDate = transactionDate;
            invoice.TransactionType = TransactionTypeEnum.Invoice;

            DataTable invoiceDetails = TransactionManager.SelectPostingData_InvoiceDetails(shopID, transactionDate);
            if (invoiceDetails.Rows.Count == 0)
            {
                // No invoice is added for a day without sales lines.
                return;
            }
            foreach (DataRow detail in invoiceDetails.Rows)
            {
                NominalAnalysisRecord nominal = new NominalAnalysisRecord();
                nominal.NominalAccount = detail["SageNominalCode"].ToString();
                nominal.CostCentre = detail["SageDepartment"].ToString();
                nominal.TaxCode = detail["SageTaxCode"].ToString();
                // Amounts are rounded to 2 decimal places per line before they are sent, so the
                // totals posted are sums of rounded values.
                nominal.GoodsValue = Math.Round(Convert.ToDecimal(detail["SalesNetValue"]), 2);
                nominal.TaxValue = Math.Round(Convert.ToDecimal(detail["SalesTaxValue"]), 2);
                nominal.Narrative = BuildNarrative(detail, Convert.ToInt32(detail["ShopID"]));
                // Lines with zero net value are dropped even if they carry tax.
                if (nominal.GoodsValue != 0)
                {
                    invoice.NominalAnalysis.Add(nominal);
                }
            }

            // An invoice whose lines all had zero net value is not sent.
            if (invoice.NominalAnalysis.Count > 0)
            {
                sageLinkTransactions.Add(invoice);
            }
        }

        private void PopulateSageLinkCredits(int shopID, DateTime transactionDate, DataRecordCollection sageLinkTransactions)
        {
            TransactionRecord credit = new TransactionRecord();
            credit.CustomerAccountNumber = Retail.ComponentManager.ParameterInfo.CustomerAccountNumber;
            credit.TransactionReference = "Shops (Credits)";
            credit.TransactionDate = transactionDate;
            credit.TransactionType = TransactionTypeEnum.Credit;

            DataTable creditDetails = TransactionManager.SelectPostingData_CreditDetails(shopID, transactionDate);
            if (creditDetails.Rows.Count == 0)
            {
                return;
            }
            foreach (DataRow detail in creditDetails.Rows)
            {
                NominalAnalysisRecord nominal = new NominalAnalysisRecord();
                nominal.NominalAccount = detail["SageNominalCode"].ToString();
                nominal.CostCentre = detail["SageDepartment"].ToString();
                nominal.TaxCode = detail["SageTaxCode"].ToString();
                // Credit values are made positive because the credit transaction type already
                // carries the direction.
                nominal.GoodsValue = Math.Abs(Math.Round(Convert.ToDecimal(detail["SalesNetValue"]), 2));
                // Tax is made positive as well, keeping it in line with the goods value.
                nominal.TaxValue = Math.Abs(Math.Round(Convert.ToDecimal(detail["SalesTaxValue"]), 2));
                nominal.Narrative = BuildNarrative(detail, Convert.ToInt32(detail["ShopID"]));
                if (nominal.GoodsValue != 0)
                {
                    credit.NominalAnalysis.Add(nominal);
                }
            }

            if (credit.NominalAnalysis.Count > 0)
            {
                sageLinkTransactions.Add(credit);
            }
        }

        private void PopulateSageLinkReceipt(DateTime transactionDate, DataTable receiptSummary,
            DataRecordCollection sageLinkTransactions, bool isPayment)
        {
            // Receipts and payments share this builder and differ only in transaction type.
            TransactionTypeEnum transactionType = TransactionTypeEnum.Receipt;
            if (isPayment)
            {
                transactionType = TransactionTypeEnum.Payment;
            }
            
            foreach (DataRow transaction in receiptSummary.Rows)
            {
                // get the splits, so that we create a transaction for each split recorded
                // a split may be the same, but integration codes should be different
                RCPendingLodegmentSplits splits = GetLodgementsSplits(transaction, transactionDate);
                // An empty split collection means splitting is turned off or the row is not a cash
                // code, so a single transaction is built from the row total.
                if (splits.Count > 0)
                {
                    foreach (RCPendingLodegmentSplit split in splits)
                    {
                        TransactionRecord subTransaction = new TransactionRecord();
                        subTransaction.CustomerAccountNumber = Retail.ComponentManager.ParameterInfo.CustomerAccountNumber;
                        subTransaction.TransactionReference = string.Format("Restaurant [{0}] ({1})", 
                            transaction["ShopCode"].ToString(), transaction["Description"].ToString());
                        // Each split carries its own receipt reference as the second reference,
                        // which tells apart transactions with the same main reference.
                        subTransaction.SecondReference = split.ReceiptReference;
                        subTransaction.CustomFields.Add(new CustomField("Narrative", 
                            string.Format("Restaurant [{0}] ({1})", 
                                transaction["ShopCode"].ToString(), split.ReceiptReference)));
                        subTransaction.TransactionDate = transactionDate;
                        subTransaction.TransactionType = transactionType;
                        subTransaction.BankReference = transaction["BankAccountNumber"].ToString();
                        // Each split value is rounded to 2 places and made positive; a split of
                        // -12.345 is posted as 12.35.
                        subTransaction.GoodsValue = Math.Abs(Convert.ToDecimal(Math.Round(split.ReceiptValue, 2)));
                        // Zero-value splits are skipped, so the number of transactions can be
                        // smaller than the number of splits.
                        if (subTransaction.GoodsValue != 0)
                        {
                            sageLinkTransactions.Add(subTransaction);
                        }
                    }
                }
                else
                {
                    TransactionRecord subTransaction = new TransactionRecord();
                    subTransaction.CustomerAccountNumber = Retail.ComponentManager.ParameterInfo.CustomerAccountNumber;
                    subTransaction.TransactionReference = string.Format("Restaurant [{0}] ({1})", 
                        transaction["ShopCode"].ToString(), transaction["Description"].ToString());
                    // The second reference uses the narrative without the shop prefix, while the
                    // custom narrative field includes it.
                    subTransaction.SecondReference = BuildNarrative(transaction);
                    subTransaction.CustomFields.Add(new CustomField("Narrative", 
                        BuildNarrative(transaction, Convert.ToInt32(transaction["ShopID"]))));
                    subTransaction.TransactionDate = transactionDate;
                    subTransaction.TransactionType = transactionType;
                    subTransaction.BankReference = transaction["BankAccountNumber"].ToString();
                    // The sign is dropped here as well, because the transaction type decides
                    // whether the value is a receipt or a payment.
                    subTransaction.GoodsValue = Math.Abs(Math.Round(Convert.ToDecimal(transaction["ReceiptValue"]), 2));
                    if (subTransaction.GoodsValue != 0)
                    {
                        sageLinkTransactions.Add(subTransaction);
                    }
                }
            }
        }

        private void PopulateSageLinkTillDifference(int shopID, DateTime transactionDate,
            DataRecordCollection sageLinkTransactions, bool isCredit)
        {
            TransactionRecord till = new TransactionRecord();
            till.CustomerAccountNumber = Retail.ComponentManager.ParameterInfo.CustomerAccountNumber;
            till.TransactionReference = "Shops (Till Difference)";
            till.TransactionDate = transactionDate;
            if (isCredit)
            {
                till.TransactionType = TransactionTypeEnum.Credit;
            }
            else
            {
                // The isCredit flag chooses both the source rows and the transaction type, so each
                // call handles only one direction.
                till.TransactionType = TransactionTypeEnum.Invoice;
            }

            DataTable tillDetails = TransactionManager.SelectPostingData_TillDifferenceDetails(shopID, transactionDate, isCredit);
            if (tillDetails.Rows.Count == 0)
            {
                return;
            }

            foreach (DataRow detail in tillDetails.Rows)
            {
                NominalAnalysisRecord nominal = new NominalAnalysisRecord();
                // All till differences post to the one nominal account from the parameters; only
                // the department varies per row.
                nominal.NominalAccount = Retail.ComponentManager.ParameterInfo.TillDifferenceNominal;
                nominal.CostCentre = detail["SageDepartment"].ToString();
                // The value is only rounded, not made absolute, so the query is expected to return
                // values with the sign suited to the chosen type.
                nominal.GoodsValue = Math.Round(Convert.ToDecimal(detail["TillDifference"]), 2);
                // Till differences carry no tax, so tax code 0 and a zero tax value are used.
                nominal.TaxCode = "0";
                nominal.TaxValue = 0;
                nominal.Narrative = string.Format("Restaurant [{0}] (Till Difference)", detail["ShopCode"].ToString());
                if (nominal.GoodsValue != 0)
                {
                    till.NominalAnalysis.Add(nominal);
                }
            }

            // A till transaction with no non-zero lines is not sent.
            if (till.NominalAnalysis.Count == 0)
            {
                return;
            }
            sageLinkTransactions.Add(till);
        }

        /// <summary>
        /// Gets lodgements splits associated with the specified restaurant transactions and date.
        /// The split possibly will be not found but as there is a support for user values, then 
        /// lodgements will be created based on those values.
        /// </summary>
        /// <param name="transaction"></param>
        /// <param name="transactionDate"></param>
        /// <returns></returns>
        private RCPendingLodegmentSplits GetLodgementsSplits(DataRow transaction, DateTime transactionDate)
        {
            // if split lodgements is disabled then just return an empty collection
            if (!Retail.ComponentManager.ParameterInfo.SplitCashLodgement)
            {
                // With splitting disabled, every receipt posts as one transaction and no totals
                // are checked.
                return new RCPendingLodegmentSplits();
            }

            // get transaction Type Link
            RCTransactionTypeLinks transactionTypeLinks = new RCTransactionTypeLinks();
            // Only the first loaded type link is used, for both the cash check and the split
            // lookup.
            transactionTypeLinks.Load(Convert.ToInt32(transaction["TransactionTypeLinkID"]));

            // get all user values lodgements for specified shop, date and link.
            RCPendingLodegmentSplits lodgements = new RCPendingLodegmentSplits();
            // Only cash integration codes are split; other codes return an empty collection and
            // post as one transaction.
            if (Retail.ComponentManager.ParameterInfo.IsCashIntegrationCode(transactionTypeLinks.First.IntegrationCode))
            {
                lodgements.Load(Convert.ToInt32(transaction["ShopID"]),
                    transactionDate, transactionTypeLinks.First.TransactionTypeLinkID); // gets all links for this shop and this date
                // check for sum of lodgements equals receipt value
                double lodgementsTotalValue = 0;
                foreach (RCPendingLodegmentSplit lodgement in lodgements)
                {
                    lodgementsTotalValue = lodgementsTotalValue + lodgement.ReceiptValue;
                }

                // The lodgement total must match the receipt value within 0.01; for example,
                // 100.00 against 100.02 fails.
                if (Math.Abs(lodgementsTotalValue - Convert.ToDouble(transaction["ReceiptValue"])) > 0.01)
                {
                    SysShop shop = SysShops.Fetch(Convert.ToInt32(transaction["ShopID"]));
                    // The exception stops the whole day: it is caught in the summary check, which
                    // then skips that day's posting.
                    throw new Exception(
                        string.Format("[{0}] {1} - Date: {2} Lodgements Split Total Mismatch!", 
                        shop.ShopCode, shop.ShopName, transactionDate.ToString()));
                }
            }

            return lodgements;
        }

        #endregion
    }
}
