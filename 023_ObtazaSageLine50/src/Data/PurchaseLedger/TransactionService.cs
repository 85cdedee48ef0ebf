using System;
using System.Diagnostics;
using SDO = SageDataObject280;

using Obtaza.SageLink;
using Obtaza.SageLink.ObjectStore.PurchaseLedger;
using Obtaza.SageLink.Collections;

namespace Obtaza.SageLine50.Data.PurchaseLedger
{
	/// <summary>
	/// Posts purchase invoices and credit notes through the Sage SDO, the purchase twin of the
	/// sales ledger service. Every record in a batch is validated before any is posted, and each
	/// record gets its own posting object.
	/// </summary>
	public class TransactionService : ServiceManagerBase
	{
		private SDO.TransactionPost _transactionPost;
		private bool _forceTaxValue = false;

		/// <summary>
		/// When true, each split's TAX_AMOUNT is the supplied TaxValue as given. When false it is
		/// worked out from the VAT code's rate on the absolute goods value.
		/// </summary>
		public bool ForceTaxValue
		{
			get { return _forceTaxValue; }
			set { _forceTaxValue = value; }
		}

		public TransactionService(Obtaza.Diagnostics.XmlLogWriter log)
			: base(log)
		{
		}

		/// <summary>
		/// Posts each record as a purchase invoice (PI) or credit (PC) and stores its posting
		/// number in ReturnedURN. Returns false if any record failed.
		/// </summary>
		public bool ImportTransactions(DataRecordCollection dataRecords)
		{
			// One invalid record rejects the whole batch before anything is posted.
			if (!ValidateDataCollection(dataRecords)) return false;

			foreach (TransactionRecord dataRecord in dataRecords)
			{
				base.RaiseBeforeDataProcessingEvent(new BeforeDataProcessingEventArgs(dataRecord));
				try
				{
					CreatePurchaseInvoiceCreditHeaderRecord(dataRecord);
				}
				catch (Exception ex)
				{
					// The failure stays on the record, and the loop goes on with the rest.
					dataRecord.Exceptions.Add(ex);
					if (EnableLogging) base.WriteLog(dataRecord, ex.Message, EventLogEntryType.Error);
				}
				finally
				{
					base.RaiseAfterDataProcessingEvent(new AfterDataProcessingEventArgs(dataRecord));
				}
			}
			return (!dataRecords.HasErrors);
		}

		/// <summary>
		/// Checks every record (supplier, type, and per analysis line amount, nominal, department
		/// and VAT code) and reports all failures in one pass. Returns false if any record failed.
		/// </summary>
		public bool ValidateDataCollection(DataRecordCollection dataRecords)
		{
			bool hasErrors = false;
			foreach (TransactionRecord dataRecord in dataRecords)
			{
				dataRecord.Exceptions.Clear();
				try
				{
					MySage.GetSupplierAccount(dataRecord.SupplierAccountNumber);
					if (dataRecord.TransactionType != TransactionTypeEnum.Invoice && dataRecord.TransactionType != TransactionTypeEnum.CreditNote)
						throw new Exception(string.Format("Invalid Transaction type id: {0}", dataRecord.TransactionType));
					if (dataRecord.NominalAnalysis.Count == 0) throw new Exception("Nominal analysis must be provided!");

					foreach (NominalAnalysisRecord nominalAnalysisItem in dataRecord.NominalAnalysis)
					{
						if (nominalAnalysisItem.GoodsValue == decimal.Zero) throw new Exception("Amount must be provided for each nominal analysis item!");
						if (string.IsNullOrEmpty(nominalAnalysisItem.NominalAccount)) throw new Exception("Nominal account must be provided for each nominal analysis item!");
						MySage.GetNominalCode(nominalAnalysisItem.NominalAccount);
						if (!string.IsNullOrEmpty(nominalAnalysisItem.CostCentre)) MySage.GetDepartment(nominalAnalysisItem.CostCentre);
						if (string.IsNullOrEmpty(nominalAnalysisItem.TaxCode)) throw new Exception("VAT code must be provided for each nominal analysis item!");
						MySage.GetTaxRate(nominalAnalysisItem.TaxCode);
					}
				}
				catch (Exception ex)
				{
					hasErrors = true;
					string errorMessage = string.Format("Type: {0}, A/C Ref: {1}, Ref: {2}, Error: {3}", dataRecord.TransactionType, dataRecord.SupplierAccountNumber, dataRecord.TransactionReference, ex.Message);
					dataRecord.Exceptions.Add(new Exception(errorMessage, ex));
				}
			}
			return (!hasErrors);
		}

		/// <summary>
		/// Builds one purchase invoice or credit note with a split per analysis line and posts it.
		/// Throws if the posting is refused.
		/// </summary>
		private void CreatePurchaseInvoiceCreditHeaderRecord(TransactionRecord dataRecord)
		{
			_transactionPost = (SDO.TransactionPost)MySage.SageApplication.Line50.CreateObject("TransactionPost");
			var supplier = MySage.GetSupplierAccount(dataRecord.SupplierAccountNumber);

			SDOHelper.Write(_transactionPost.Header, "TYPE", dataRecord.TransactionType == TransactionTypeEnum.Invoice ? "PI" : "PC");
			SDOHelper.Write(_transactionPost.Header, "CURRENCY", supplier.Fields.Item("CURRENCY").Value);
			SDOHelper.Write(_transactionPost.Header, "ACCOUNT_REF", supplier.Fields.Item("ACCOUNT_REF").Value);
			SDOHelper.Write(_transactionPost.Header, "DATE", dataRecord.TransactionDate);
			SDOHelper.Write(_transactionPost.Header, "POSTED_DATE", dataRecord.TransactionDate);
			SDOHelper.Write(_transactionPost.Header, "INV_REF", dataRecord.TransactionReference);
			SDOHelper.Write(_transactionPost.Header, "DETAILS", dataRecord.SecondReference);

			foreach (NominalAnalysisRecord nominalAnalysisRecord in dataRecord.NominalAnalysis)
			{
				decimal taxRate = MySage.GetTaxRate(nominalAnalysisRecord.TaxCode);
				SDO.SplitData splitData = (SDO.SplitData)SDOHelper.Add(_transactionPost.Items);
				splitData.Fields.Item("TYPE").Value = SDOHelper.Read(_transactionPost.Header, "TYPE");
				splitData.Fields.Item("NOMINAL_CODE").Value = nominalAnalysisRecord.NominalAccount.ToUpper();
				splitData.Fields.Item("DEPT_NUMBER").Value = (nominalAnalysisRecord.CostCentre ?? string.Empty).ToUpper();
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

			// ReturnedURN is set only on success; a refusal throws with the engine's last error.
			if (_transactionPost.Update())
				dataRecord.ReturnedURN = _transactionPost.PostingNumber;
			else
				throw new Exception(string.Format("Invoice/Credit Note Posting failed for the following reason: {0}", MySage.SageApplication.Line50SDOEngine.LastError.Text));
		}
	}
}
