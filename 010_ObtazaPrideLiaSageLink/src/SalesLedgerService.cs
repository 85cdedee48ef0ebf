/*
 * Imports sales-ledger transactions by building and posting SDO TransactionPost objects.
 * ImportTransactions first runs ValidateDataCollection over the whole batch. If any record fails,
 * nothing is posted. Otherwise each record is routed by type either to the invoice/credit header
 * builder or to the payment/receipt header builder. Each builder fills a header, adds split lines
 * through its helpers and posts with Update. The shared _transactionPost field holds the posting
 * being assembled, so a header builder must create it before its split helpers run, and one
 * instance cannot build two postings at once.
 */
using System;
using System.Diagnostics;
using SDO = SageDataObject280;

using Obtaza.Diagnostics;
using Obtaza.SageLink;
using Obtaza.SageLink.ObjectStore;
using Obtaza.SageLink.ObjectStore.SalesLedger;
using Obtaza.SageLink.Collections;
using Obtaza.SageLine50;


namespace Obtaza.PrideLia.SageLink
{
	public class SalesLedgerService : ServiceManagerBase
	{


		/// <summary>
		/// The posting being assembled. Each header-builder call replaces it, and the split helpers
		/// add items to it and read its header TYPE.
		/// </summary>
		private SDO.TransactionPost _transactionPost;
		/// <summary>
		/// When true, split lines take the TaxValue supplied on the record or item as it is,
		/// instead of computing tax from the looked-up tax rate. Defaults to false.
		/// </summary>
		private bool _forceTaxValue = false;
		public bool ForceTaxValue
		{
			get { return _forceTaxValue; }
			set { _forceTaxValue = value; }
		}
		public SalesLedgerService(XmlLogWriter log)
			: base(log)
		{			
		}
		
		/// <summary>
		/// Manage importing of transaction records.
		/// </summary>
		/// <param name="dataRecords">Records for import.</param>
		/// <returns>True if successful, false if any transactions failed.</returns>
		public bool ImportTransactions(DataRecordCollection dataRecords)
		{
			// The outer handler covers validation and the loop. Anything that escapes the
			// per-record handler is logged as critical and then rethrown to the caller.
			try
			{
				// Validation is all-or-nothing. One invalid record stops the whole batch before
				// any posting, and each failing record keeps its wrapped error in Exceptions.
				if (!ValidateDataCollection(dataRecords)) return false;

				foreach (TransactionRecord dataRecord in dataRecords)
				{
					// fire event to handle anything that is supposed to happen before processing this transaction.
					base.RaiseBeforeDataProcessingEvent(new BeforeDataProcessingEventArgs(dataRecord));

					// Per-record handler: a failure is stored on that record and the loop
					// continues, so later records still post after an earlier one fails. The
					// after-processing event fires whether or not the record failed.
					try
					{
						// Save the record based on the transaction type, as the SDO layer has different function 
						// to save the different records.
						switch ((TransactionTypeEnum)dataRecord.TransactionType)
						{
							// Opening-balance types share the invoice/credit path. The header
							// builder adds their default details and tax code.
							case (TransactionTypeEnum.SalesInvoice):
							case (TransactionTypeEnum.SalesCreditNote):
							case (TransactionTypeEnum.SalesOpInvoice):
							case (TransactionTypeEnum.SalesOpCredit):
								CreateSalesInvoiceCreditHeaderRecord(dataRecord);
								break;

							case (TransactionTypeEnum.SalesPayment):
							case (TransactionTypeEnum.SalesReceipt):
								CreateSalesPaymentReceiptHeaderRecord(dataRecord);
								break;

							default:
								throw new Exception(string.Format("Invalid Transaction type id: {0}", dataRecord.TransactionType));
						}
					}
					catch (Exception ex)
					{
						// The exception is kept on the record itself. The batch result below is
						// read from the collection's HasErrors.
						dataRecord.Exceptions.Add(ex);
						base.WriteLog(dataRecord, ex.Message, EventLogEntryType.Error);
						ComponentManager.HandleErrorOfLastResort("Obtaza.PrideLia.SageLink.SalesLedgerService.ImportTransactions_Inner", ex);
					}
					finally
					{
						// fire event to handle anything that is supposed to happen after processing this transaction.
						base.RaiseAfterDataProcessingEvent(new AfterDataProcessingEventArgs(dataRecord));
					}
				}

				// True only if the collection reports no errors once every record has been
				// attempted.
				return (!dataRecords.HasErrors);
			}
			catch (Exception ex)
			{
				base.WriteLog(string.Format("Critical Error: {0}", ex.Message), EventLogEntryType.Error);
				ComponentManager.HandleErrorOfLastResort("Obtaza.PrideLia.SageLink.SalesLedgerService.ImportTransactions", ex);
				throw ex;
			}
		}

		/// <summary>
		/// Checks every record without posting anything. For each record it first clears old
		/// exceptions, then checks that the customer and the codes the type needs exist, using
		/// MySage lookups. The first failure stops the checks for that record. That failure is
		/// wrapped with the record's type and account, and the loop still goes on, so all records
		/// are checked in one pass. Returns false if any record failed.
		/// </summary>
		public bool ValidateDataCollection(DataRecordCollection dataRecords)
		{
			try
			{
				bool hasErrors = false;

				foreach (TransactionRecord dataRecord in dataRecords)
				{
					// Clearing first means errors from an earlier validation or import run do not
					// carry into this result.
					dataRecord.Exceptions.Clear();

					try
					{
						// Validate customer
						MySage.GetCustomerAccount(dataRecord.CustomerAccountNumber);

						// The customer lookup just above is relied on to throw for an unknown
						// account. The switch then decides which fields each type must carry.
						switch ((TransactionTypeEnum)dataRecord.TransactionType)
						{
							case (TransactionTypeEnum.SalesInvoice):
							case (TransactionTypeEnum.SalesCreditNote):
								// With no analysis items, the record's own goods value, nominal
								// code, department and tax code describe the single line. With
								// items, each item is checked instead and the record-level fields
								// are ignored.
								if (dataRecord.NominalAnalysis.Count == 0)
								{
									// validate goods value
									if (dataRecord.GoodsValue == decimal.Zero) throw new Exception("Amount cannot be zero");
                                    // Validate Nominal Code Type
                                    ValidateNominalCode(dataRecord.NominalCode);
									// Validate department
									if (!string.IsNullOrEmpty(dataRecord.Department)) MySage.GetDepartment(dataRecord.Department);

									// Validate VAT code
									if (string.IsNullOrEmpty(dataRecord.TaxCode)) throw new Exception("VAT code must be provided for each nominal analysis item!");
									// Called only to confirm the tax code exists; the returned
									// rate is discarded here.
									MySage.GetTaxRate(dataRecord.TaxCode);
								}
								else
								{
									foreach (NominalAnalysisRecord nominalAnalysisItem in dataRecord.NominalAnalysis)
									{
										// validate goods value
										if (nominalAnalysisItem.GoodsValue == decimal.Zero) throw new Exception("Amount must be provided for each nominal analysis item!");
                                        // Validate Nominal Code Type
                                        ValidateNominalCode(nominalAnalysisItem.NominalAccount);
										// Validate department
										if (!string.IsNullOrEmpty(nominalAnalysisItem.Department)) MySage.GetDepartment(nominalAnalysisItem.Department);

										// Validate VAT code
										if (string.IsNullOrEmpty(nominalAnalysisItem.TaxCode)) throw new Exception("VAT code must be provided for each nominal analysis item!");
										MySage.GetTaxRate(nominalAnalysisItem.TaxCode);
									}
								}
								break;

							// Opening balances must be one line. Nominal code, department and tax
							// code are optional and are checked only when given, because the
							// header builder supplies a default tax code when it is empty.
							case (TransactionTypeEnum.SalesOpInvoice):
							case (TransactionTypeEnum.SalesOpCredit):
								// validate opening balance entry
								if (dataRecord.NominalAnalysis.Count > 0) throw new Exception("Opening Balance Invoices cannot have Nominal Analysis Items");
								if (dataRecord.GoodsValue == decimal.Zero) throw new Exception("Amount cannot be zero");
								if (!string.IsNullOrEmpty(dataRecord.NominalCode)) ValidateNominalCode(dataRecord.NominalCode);
								if (!string.IsNullOrEmpty(dataRecord.Department)) MySage.GetDepartment(dataRecord.Department);
								if (!string.IsNullOrEmpty(dataRecord.TaxCode)) MySage.GetTaxRate(dataRecord.TaxCode);
								break;

							case (TransactionTypeEnum.SalesPayment):
							case (TransactionTypeEnum.SalesReceipt):
								// validate goods value
								if (dataRecord.GoodsValue == decimal.Zero) throw new Exception("Amount cannot be zero!");
								// validate bank reference 
								if (dataRecord.BankReference.Trim() == string.Empty) throw new Exception("No Bank Reference must be provided for each Payment/Receipt!");
								// The bank reference must be non-blank and must resolve through
								// GetBank. A null reference fails at Trim and is reported through
								// the same catch as any other failure.
								MySage.GetBank(dataRecord.BankReference);
								break;

							default:
								throw new Exception(string.Format("Invalid Transaction type id: {0}", dataRecord.TransactionType));
						}
					}
					catch (Exception ex)
					{
						hasErrors = true;

						string errorMessage = "Tran ID: {0}, Type: {1}, A/C Ref: {2}, Error: {3}";
						errorMessage = string.Format(errorMessage, dataRecord.TransactionType, ((TransactionTypeEnum)(dataRecord.TransactionType)).ToString(), dataRecord.CustomerAccountNumber, ex.Message);
						// The original exception becomes the inner exception, so the lookup's own
						// detail survives alongside the record context.
						dataRecord.Exceptions.Add(new Exception(errorMessage, ex));
						ComponentManager.HandleErrorOfLastResort("Obtaza.PrideLia.SageLink.SalesLedgerService.ValidateDataCollection", ex);
					}
				}

				return (!hasErrors);
			}
			catch (Exception ex)
			{
				// Only errors outside the per-record handler reach here, for example while
				// enumerating the collection. The message is rebuilt and no inner exception is
				// attached.
				throw new Exception(string.Format("Data Validation failed due to an unexpected error: {0}", ex.Message));
			}
		}

        /// <summary>
        /// Validates Nominal Code type, When Nominal code is blank Type 0 is used in SDO so invesigates for blank.
        /// If blank code is provided type 0 becomes available.
        /// </summary>
        /// <param name="nominalCode"> If of Nominal</param>
	    private void ValidateNominalCode(string nominalCode)
	    {
            if (string.IsNullOrEmpty(nominalCode)) throw new Exception("Nominal account must be provided for each nominal analysis item!");
	        var nominal = MySage.GetNominalCode(nominalCode);
		    // The control type is converted to Int16, and only the listed values pass. For
		    // example, a code with control type 13 is accepted, while any unlisted value throws
		    // with the code and its type in the message.
		    switch (System.Convert.ToInt16(nominal.ControlType))
            {
                case 0:                  // Nominal
                case 5:                 // Creditors
                case 7:                 // Purchase VAT
                case 8:                 // Purchase Control
                case 9:                 // Payments
                case 10:                // Bank Accounts
                case 11:                // Fixed Asset
                case 12:                // Stock
                case 13:                // Sales
                case 14:                // Sales VAT
                case 15:                // Sales Control
                case 16:                // Debtors
                    break;
                default:
                    throw new Exception(string.Format("Invalid Nominal Code Type: [{0}] {1}", nominalCode,nominal.ControlType.ToString()));
            }
	    }
		/// <summary>
		/// Creates a fresh posting, checks the type, fills the header from the stored customer
		/// account and the record, adds split lines, then posts with Update. On success the posting
		/// number is written back to ReturnedURN. On failure the engine's last error text is
		/// thrown, and ImportTransactions attaches it to the record.
		/// </summary>
		public void CreateSalesInvoiceCreditHeaderRecord(TransactionRecord dataRecord)
		{
			_transactionPost = (SDO.TransactionPost)MySage.SageApplication.Line50.CreateObject("TransactionPost");

			switch (dataRecord.TransactionType)
			{				
				case (TransactionTypeEnum.SalesInvoice):
				case (TransactionTypeEnum.SalesCreditNote):
				case (TransactionTypeEnum.SalesOpInvoice):
				case (TransactionTypeEnum.SalesOpCredit):
					break;
				default:
					throw new Exception(string.Format("Invalid Transaction type id: {0}", dataRecord.TransactionType));
			}

			if (dataRecord.TransactionType == (TransactionTypeEnum.SalesOpInvoice) || dataRecord.TransactionType == (TransactionTypeEnum.SalesOpCredit))
			{
				// These defaults are written onto the record itself, so the header and split
				// DETAILS and TAX_CODE pick them up, and the caller sees the changed values
				// afterwards.
				if (string.IsNullOrEmpty(dataRecord.SecondReference)) dataRecord.SecondReference = "Opening Balance";
				if (string.IsNullOrEmpty(dataRecord.TaxCode)) dataRecord.TaxCode = "T9"; // set T9 tax code for opening balance invoices
			}

			var customer = MySage.GetCustomerAccount(dataRecord.CustomerAccountNumber);

			// Currency and account reference come from the stored customer account rather than
			// from the input record.
			SDOHelper.Write(_transactionPost.Header, "CURRENCY", customer.Fields.Item("CURRENCY").Value);
			SDOHelper.Write(_transactionPost.Header, "ACCOUNT_REF", customer.Fields.Item("ACCOUNT_REF").Value);
			SDOHelper.Write(_transactionPost.Header, "DATE", dataRecord.TransactionDate);
			SDOHelper.Write(_transactionPost.Header, "POSTED_DATE", dataRecord.TransactionDate);
			SDOHelper.Write(_transactionPost.Header, "INV_REF", dataRecord.TransactionReference);
			SDOHelper.Write(_transactionPost.Header, "DETAILS", dataRecord.SecondReference);
			// Invoices and opening-balance invoices post as SI; credit notes and opening-balance
			// credits post as SC. Split lines copy TYPE from the header, so it must be written
			// before the split helpers run.
			SDOHelper.Write(_transactionPost.Header, "TYPE", dataRecord.TransactionType == TransactionTypeEnum.SalesInvoice || dataRecord.TransactionType == TransactionTypeEnum.SalesOpInvoice ? "SI" : "SC");

            // This choice mirrors validation: with no analysis items, one line is built from the
            // record-level fields.
            if (dataRecord.NominalAnalysis.Count == 0)
                CreateSalesInvoiceSplitRecord(dataRecord);
            else
                CreateSalesInvoiceSplitRecords(dataRecord);


			if (_transactionPost.Update())
			{
				dataRecord.ReturnedURN = _transactionPost.PostingNumber;
			}
			else
			{
				throw new Exception(string.Format("Invoice/Credit Note Posting failed for the following reason: {0}", MySage.SageApplication.Line50SDOEngine.LastError.Text));
			}
		}

		/// <summary>
		/// Builds one split line from the record-level fields. The nominal, cost-centre and tax
		/// lookups run before the item is added, so an unknown code throws before the posting gains
		/// a line.
		/// </summary>
		private void CreateSalesInvoiceSplitRecord(TransactionRecord dataRecord)
		{
			SDO.SplitData splitData = null;
			MySage.GetNominalCode(dataRecord.NominalCode);
			if (!string.IsNullOrEmpty(dataRecord.CostCentre)) MySage.GetDepartment(dataRecord.CostCentre);
			decimal taxRate = MySage.GetTaxRate(dataRecord.TaxCode);

			splitData = (SDO.SplitData)SDOHelper.Add(_transactionPost.Items);
			splitData.Fields.Item("TYPE").Value = SDOHelper.Read(_transactionPost.Header, "TYPE");
			splitData.Fields.Item("NOMINAL_CODE").Value = dataRecord.NominalCode.ToUpper();
			splitData.Fields.Item("DEPT_NUMBER").Value = dataRecord.CostCentre.ToUpper();
			splitData.Fields.Item("TAX_CODE").Value = dataRecord.TaxCode;
			// Net is written as an absolute value, and so is computed tax. For example, goods 100
			// at rate 20 gives net 100 and tax 20, and goods -50 at rate 20 gives net 50 and tax
			// 10. A forced TaxValue is written with its sign unchanged.
			splitData.Fields.Item("NET_AMOUNT").Value = Math.Abs(dataRecord.GoodsValue);
			if (_forceTaxValue)
				splitData.Fields.Item("TAX_AMOUNT").Value = dataRecord.TaxValue;
			else
				splitData.Fields.Item("TAX_AMOUNT").Value = Math.Abs((dataRecord.GoodsValue * taxRate) / 100);
			splitData.Fields.Item("DATE").Value = dataRecord.TransactionDate;
			splitData.Fields.Item("INTERNAL_REF").Value = dataRecord.TransactionReference;
			splitData.Fields.Item("DETAILS").Value = dataRecord.SecondReference;
		}

		/// <summary>
		/// Adds one split line per nominal analysis item. Each item supplies its own code, cost
		/// centre, tax code, amounts, reference and narrative, while every line takes the record's
		/// transaction date.
		/// </summary>
		private void CreateSalesInvoiceSplitRecords(TransactionRecord dataRecord)
		{
			SDO.SplitData splitData = null;
			foreach (NominalAnalysisRecord nominalAnalysisRecord in dataRecord.NominalAnalysis)
			{
				MySage.GetNominalCode(nominalAnalysisRecord.NominalAccount);
				// The department lookup is skipped only when the cost centre is exactly empty.
				if (nominalAnalysisRecord.CostCentre != string.Empty) MySage.GetDepartment(nominalAnalysisRecord.CostCentre);
				decimal taxRate = MySage.GetTaxRate(nominalAnalysisRecord.TaxCode);

				splitData = (SDO.SplitData)SDOHelper.Add(_transactionPost.Items);
				splitData.Fields.Item("TYPE").Value = SDOHelper.Read(_transactionPost.Header, "TYPE");
				splitData.Fields.Item("NOMINAL_CODE").Value = nominalAnalysisRecord.NominalAccount.ToUpper();
				splitData.Fields.Item("DEPT_NUMBER").Value = nominalAnalysisRecord.CostCentre.ToUpper();
				splitData.Fields.Item("TAX_CODE").Value = nominalAnalysisRecord.TaxCode;
				splitData.Fields.Item("NET_AMOUNT").Value = Math.Abs(nominalAnalysisRecord.GoodsValue);
				if (_forceTaxValue)
					splitData.Fields.Item("TAX_AMOUNT").Value = nominalAnalysisRecord.TaxValue;							
				else
					splitData.Fields.Item("TAX_AMOUNT").Value = Math.Abs((nominalAnalysisRecord.GoodsValue * taxRate) / 100);
	
				splitData.Fields.Item("DATE").Value = dataRecord.TransactionDate;
				splitData.Fields.Item("INTERNAL_REF").Value = nominalAnalysisRecord.ReferenceNumber;
				splitData.Fields.Item("DETAILS").Value = nominalAnalysisRecord.Narrative;
			}
		}

		/// <summary>
		/// Checks the type before creating the posting object, so an invalid type leaves
		/// _transactionPost untouched. The bank reference is looked up and written in upper case.
		/// TYPE is SR for receipts and SP for payments. A single split line is added, and Update
		/// posts the result and returns the posting number through ReturnedURN.
		/// </summary>
		public void CreateSalesPaymentReceiptHeaderRecord(TransactionRecord dataRecord)
		{
			switch (dataRecord.TransactionType)
			{
				case (TransactionTypeEnum.SalesPayment):
				case (TransactionTypeEnum.SalesReceipt):
					break;
				default:
					throw new Exception(string.Format("Invalid Transaction type id: {0}", dataRecord.TransactionType));
			}

			_transactionPost = (SDO.TransactionPost)MySage.SageApplication.Line50.CreateObject("TransactionPost");

			var customer = MySage.GetCustomerAccount(dataRecord.CustomerAccountNumber);
			
			SDOHelper.Write(_transactionPost.Header, "CURRENCY", customer.Fields.Item("CURRENCY").Value);
			SDOHelper.Write(_transactionPost.Header, "ACCOUNT_REF", customer.Fields.Item("ACCOUNT_REF").Value);
			SDOHelper.Write(_transactionPost.Header, "DATE", dataRecord.TransactionDate);
			SDOHelper.Write(_transactionPost.Header, "POSTED_DATE", dataRecord.TransactionDate);
			SDOHelper.Write(_transactionPost.Header, "INV_REF", dataRecord.TransactionReference);
			SDOHelper.Write(_transactionPost.Header, "DETAILS", dataRecord.SecondReference);
			MySage.GetBank(dataRecord.BankReference);
			SDOHelper.Write(_transactionPost.Header, "BANK_CODE", dataRecord.BankReference.ToUpper());
			SDOHelper.Write(_transactionPost.Header, "TYPE", dataRecord.TransactionType == TransactionTypeEnum.SalesReceipt ? "SR" : "SP");

			CreateSalesPaymentReceiptSplitRecord(dataRecord);

			if (_transactionPost.Update())
			{
				dataRecord.ReturnedURN = _transactionPost.PostingNumber;
			}
			else
			{
				throw new Exception(string.Format("Receipt / Payment Posting failed for the following reason: {0}", MySage.SageApplication.Line50SDOEngine.LastError.Text));
			}
		}

		/// <summary>
		/// Adds the single line for a payment or receipt, carrying the absolute goods value with
		/// tax forced to zero and a fixed tax code.
		/// </summary>
		public void CreateSalesPaymentReceiptSplitRecord(TransactionRecord dataRecord)
		{
			SDO.SplitData splitData = null;
			splitData = (SDO.SplitData)SDOHelper.Add(_transactionPost.Items);
			splitData.Fields.Item("TAX_CODE").Value = Convert.ToInt16(9);
			splitData.Fields.Item("TYPE").Value = SDOHelper.Read(_transactionPost.Header, "TYPE");
			splitData.Fields.Item("NET_AMOUNT").Value = Math.Abs(dataRecord.GoodsValue);
			splitData.Fields.Item("TAX_AMOUNT").Value = 0;
			splitData.Fields.Item("DATE").Value = dataRecord.TransactionDate;

			try
			{
				// DETAILS uses the "Narrative" custom field when it is present. If the lookup
				// returns null, or any step throws, the record's SecondReference is used instead.
				CustomField cf = dataRecord.CustomFields["Narrative"];
				if (cf == null)
					splitData.Fields.Item("DETAILS").Value = dataRecord.SecondReference;
				else
					splitData.Fields.Item("DETAILS").Value = cf.FieldValue.ToString();
			}
			catch (Exception) 
			{
				splitData.Fields.Item("DETAILS").Value = dataRecord.SecondReference;
			}
			
		}
	}
}
