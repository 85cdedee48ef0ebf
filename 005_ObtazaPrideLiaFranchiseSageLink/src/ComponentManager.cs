/*
 * Gathers pending supplier invoices and credits for a date range and document number, builds Sage
 * purchase ledger transactions from them, and records the outcome. The constructor stores the
 * filter, and PrepareForPostings loads the pending documents and merges them into posting headers
 * in _postings. PostPendingTransaction then needs those headers: it turns each one into a
 * transaction record with nominal analysis lines taken from a drill-down table. It validates the
 * whole batch and imports it only if validation found no errors. Headers with no non-zero goods
 * lines are set aside in ZeroValuePostings and are not sent to Sage. PostInvoice writes results
 * back, one posting at a time, inside a DataServer transaction.
 */
using System;
using Obtaza.Data.Core;
using Obtaza.SageL50v28.Data.PurchaseLedger;
using Obtaza.SageLink;
using Obtaza.PrideLia.Franchise.BusinessObjects;
using Obtaza.PrideLia.Franchise.PersistentObjects;
using Obtaza.PrideLia.Franchise.DrillDown;
using Obtaza.SageLink.Collections;
using static SageL50Shell.Core.Component;
using Obtaza.SageLink.ObjectStore.PurchaseLedger;
using Obtaza.SageLink.ObjectStore;
using SageDataObject280;
using System.Data;
using System.Data.OleDb;

namespace Obtaza.PrideLia.Franchise.SageLink
{
    public class ComponentManager
    {
        public ComponentManager()
        {
        }
    }

    public class TransactionService
    {
        private DateTime _dateFrom;
        private DateTime _dateTo;
        private String _documentNumber;
        private DataRecordCollection _sageLinkInvoices;
        private FCPendInvoiceCredits _documents;
        private FCSupplierInvoicePostings _zeroValuePostings;
        /// <summary>
        /// Created on first access and then kept for the life of this service, so each
        /// PostPendingTransaction call adds to the same collection.
        /// </summary>
        public FCSupplierInvoicePostings ZeroValuePostings
        {
            get
            {
                if (_zeroValuePostings == null)
                    _zeroValuePostings = new Franchise.BusinessObjects.FCSupplierInvoicePostings();
                return _zeroValuePostings;
            }
        }
        private FCSupplierInvoicePostings _postings;
        /// <summary>
        /// Before PrepareForPostings runs, this returns a new empty collection each time without
        /// storing it, so adding to that result does not change _postings.
        /// </summary>
        public FCSupplierInvoicePostings Postings
        {
            get 
            {
                if (_postings == null)
                    return new FCSupplierInvoicePostings();
                return _postings; 
            }
        }

        
        public TransactionService(DateTime dateFrom, DateTime dateTo, String docNumber)
        {
            _dateFrom = dateFrom;
            _dateTo = dateTo;
            _documentNumber=docNumber;
            
        }

        public void PrepareForPostings()
        {
            _documents = new Franchise.BusinessObjects.FCPendInvoiceCredits();
            _documents.Load(_dateFrom,_dateTo,_documentNumber);

            // An empty load is an error, so an unmatched filter never reaches the posting stage.
            if (_documents.Count == 0)
                throw new Exception("There is no documents to post!");

            

            foreach (FCPendInvoiceCredit document in _documents)
                UpdatePostingHeader(document);
        }

        public Boolean PostPendingTransaction()
        {
            // _postings is only assigned by UpdatePostingHeader, so PrepareForPostings must have
            // run and loaded at least one document.
            if (_postings == null)
                throw new Exception("Postings Have not been prepared!");

            PopulateSageLinkCollections();

            // The false pass only validates; the true pass imports, and it runs only when
            // validation left no record with errors.
            Boolean success=PostTransactions(false);
            if(success)
                PostTransactions(true);

            // success tells TransferErrorMessages whether to write results back; after a failed
            // validation only the error text is copied.
            TransferErrorMessages(success);
            // The result reflects errors left by the last pass that ran, validation or import.
            return !_sageLinkInvoices.HasErrors;
        }

        private void PopulateSageLinkCollections()
        {
            _sageLinkInvoices = new DataRecordCollection();
            foreach (FCSupplierInvoicePosting posting in _postings)
            {
                TransactionRecord record=PopulateSageLinkCollections(posting);
                // A header whose drill-down rows all have zero goods value ends up with no
                // analysis lines and is kept out of the Sage batch.
                if (record.NominalAnalysis.Count > 0)
                    _sageLinkInvoices.Add(record);
                else
                    ZeroValuePostings.Add(posting);
            }
        }

        private TransactionRecord PopulateSageLinkCollections(FCSupplierInvoicePosting posting)
        {
            TransactionRecord poHeader = new TransactionRecord();

            poHeader.SupplierAccountNumber = posting.SupplierInvoice.SupplierCode;
            poHeader.TransactionReference = posting.SupplierInvoice.DocumentNumber;
            poHeader.TransactionDate = posting.DocumentDate;
            if (posting.DocumentType == DocumentTypeEnum.Invoice)
                poHeader.TransactionType = TransactionTypeEnum.Invoice;
            else
                poHeader.TransactionType = TransactionTypeEnum.Credit;

            // The posting is stored as the first custom field; TransferErrorMessages reads it back
            // by index 0 to map each record to its posting.
            poHeader.CustomFields.Add(new CustomField("FCSupplierInvoicePosting",posting));
            
            DataTable drillDown = DrillDownManager.GetDrillDown(posting,_dateFrom,_dateTo,_documentNumber);

            foreach (DataRow row in drillDown.Rows)
            {
                NominalAnalysisRecord glRecord = new NominalAnalysisRecord();

                glRecord.NominalAccount = row["SageNominalCode"].ToString();
                glRecord.CostCentre = row["SageDepartment"].ToString();
                glRecord.TaxCode = row["SageTaxCode"].ToString();
                // Values are made positive, so the invoice or credit sign comes only from
                // TransactionType; for example, a line net of -50.00 on a credit is sent as 50.00.
                glRecord.GoodsValue = Math.Abs(Convert.ToDecimal(row["LineNetValue"]));
                glRecord.TaxValue = Math.Abs(Convert.ToDecimal(row["LineTaxValue"]));

                var nominalCode = Obtaza.SageLine50.MySage.GetNominalCode(glRecord.NominalAccount);
                string nominalName=nominalCode.Fields.Item("NAME").Value.ToString();
                // The department column must hold an integer, or int.Parse throws and stops
                // building the whole batch.
                var department = Obtaza.SageLine50.MySage.GetDepartment(int.Parse(glRecord.CostCentre));
                string deptName = department.Fields.Item("NAME").Value.ToString();

                // With prefix "PL", nominal name "Sales" and department name "North", the
                // narrative is "PL Sales - North"; Trim drops the leading space when the prefix is
                // empty.
                glRecord.Narrative = string.Format("{0} {1} - {2}", Franchise.ComponentManager.ParameterInfo.NarrativePrefix, nominalName, deptName).Trim();
                
                

                // A line with zero goods value is dropped even if it has tax value.
                if (glRecord.GoodsValue != 0)
                    poHeader.NominalAnalysis.Add(glRecord);
            }

            return poHeader;
        }

        private Boolean PostTransactions(Boolean post)
        {
            // A new Sage transaction service is built on each pass; any errors are recorded on the
            // records in _sageLinkInvoices, which the return value reads.
            Obtaza.SageLine50.Data.PurchaseLedger.TransactionService ts = new Obtaza.SageLine50.Data.PurchaseLedger.TransactionService(null);
            ts.EnableLogging = false;
            ts.EnableRaisingEvents = false;
            ts.ForceTaxValue = true;
            ts.ProcessAsBatch = true;
            if (post)
                ts.ImportTransactions(_sageLinkInvoices);
            else
                ts.ValidateDataCollection(_sageLinkInvoices);

            return !_sageLinkInvoices.HasErrors;
        }

        private void TransferErrorMessages(Boolean post)
        {
            foreach (TransactionRecord poHeader in _sageLinkInvoices)
            {
                // The cast depends on the posting having been added as custom field 0 when the
                // record was built.
                FCSupplierInvoicePosting posting = (FCSupplierInvoicePosting)poHeader.CustomFields[0].FieldValue;
                if (poHeader.HasErrors)
                    posting.PostingError = poHeader.GetExceptions();

                if (post)
                    PostInvoice(posting, poHeader.ReturnedURN);

            }
            if (post)
            {
                foreach (FCSupplierInvoicePosting posting in ZeroValuePostings)
                {
                    // Zero-value postings get URN 0 because no Sage transaction was created for
                    // them.
                    PostInvoice(posting, 0);
                }
            }
        }

        public void PostInvoice(FCSupplierInvoicePosting posting, long urn)
        {
            try
            {
                // The posting update, the SQL scripts and the invoice status change commit
                // together, or all roll back if any step throws.
                DataServer.BeginTransaction();
                posting.PostedURN = Convert.ToInt32(urn);
                posting.Update();
                
                // The drill-down scripts run only for postings without posting errors, so a
                // rejected posting leaves its pending rows in place.
                if (!posting.HasPostingErrors)
                {
                    OleDbCommand p1 = Obtaza.PrideLia.ComponentManager.PrepareSPCommand(DrillDownQueryEngine.PostDocumentHeaderCreateScript(posting, _dateFrom, _dateTo));
                    OleDbCommand p2 = Obtaza.PrideLia.ComponentManager.PrepareSPCommand(DrillDownQueryEngine.PostDocumentLineCreateScript(posting, _dateFrom, _dateTo));
                    OleDbCommand p3 = Obtaza.PrideLia.ComponentManager.PrepareSPCommand(DrillDownQueryEngine.DeleteDocumentLineCreateScript(posting, _dateFrom, _dateTo));
                    OleDbCommand p4 = Obtaza.PrideLia.ComponentManager.PrepareSPCommand(DrillDownQueryEngine.DeleteDocumentHeaderCreateScript(posting, _dateFrom, _dateTo));
                    // The scripts run in this order: post the header, post the lines, delete the
                    // lines, then delete the header.
                    p1.ExecuteNonQuery();
                    p2.ExecuteNonQuery();
                    p3.ExecuteNonQuery();
                    p4.ExecuteNonQuery();

                    
                }
                // If any pending documents remain for the supplier invoice, it is marked partially
                // posted; otherwise it is fully posted.
                if (FCSupplierInvoices.CountPending(posting.SupplierInvoiceID) > 0)
                    posting.SupplierInvoice.PostedStatus = DocumentPostedStatusEnum.PartiallyPosted;
                else
                    posting.SupplierInvoice.PostedStatus = DocumentPostedStatusEnum.FullyPosted;

                posting.SupplierInvoice.Update();
                DataServer.Commit();
            }
            catch (Exception ex)
            {
                DataServer.Rollback();
                throw ex;
            }
        }

        /// <summary>
        /// Merges pending documents into one header per supplier invoice and document type; for
        /// example, two credits of 100 and 20 net on the same invoice give one credit posting with
        /// a net value of 120.
        /// </summary>
        private FCSupplierInvoicePosting UpdatePostingHeader(FCPendInvoiceCredit document)
        {
            if (_postings == null)
                _postings = new FCSupplierInvoicePostings();

            FCSupplierInvoicePosting posting = null;

            foreach (FCSupplierInvoicePosting fcPosting in _postings)
                if (fcPosting.SupplierInvoiceID == document.SupplierInvoiceID && fcPosting.DocumentType == document.DocumentType)
                {
                    posting = fcPosting;
                    break;
                }

            if (posting == null)
            {
              posting= _postings.AddNew();
              posting.DocumentDate = document.SupplierInvoice.DocumentDate;
              posting.DocumentType = document.DocumentType;
              // The user and time are set only when the header is first created, not for documents
              // merged into it later.
              posting.PostedBy = SageApplication.SageUserName;
              posting.PostedOn = DateTime.Now;
              posting.SupplierInvoiceID = document.SupplierInvoiceID;
            }

            posting.PostedNetValue+=document.TotalNetValue;
            posting.PostedTaxValue+=document.TotalTaxValue;

            posting.PendingDocuments.Add(document);

           return posting; 
        }
    }
}
