/*
 * Works against the Sage company directly. It looks up departments, banks, suppliers and nominals
 * through MySage, posts a sales receipt through SalesLedgerService and reads its audit split over
 * ODBC, and checks that one bad record refuses a whole batch and that a cancel stops a run.
 * Receipt builds each test's receipt for customer CASH against bank 1200.
 */
using System;
using System.Data.Odbc;
using Obtaza.PrideLia.SageLink;
using Obtaza.SageLine50;
using Obtaza.SageLink;
using Obtaza.SageLink.Collections;
using Obtaza.SageLink.ObjectStore.SalesLedger;
using Obtaza.Tests.Core;
using Xunit;

namespace Obtaza.Tests.Sage
{
    [Collection("Shell component")]
    public class SagePostingTests : CoreTestBase
    {
        [Fact]
        public void MySageLooksUpTheCompanysRecordsAndRefusesUnknownOnes()
        {
            Assert.Equal("Camden", (string)MySage.GetDepartment("1").Fields.Item("NAME").Value);
            Assert.Equal("Bank Current Account", (string)MySage.GetBank("1200").Fields.Item("NAME").Value);
            Assert.Equal("Fresh Food Wholesale Ltd", (string)MySage.GetSupplierAccount("FOOD01").Fields.Item("NAME").Value);
            Assert.False(string.IsNullOrEmpty((string)MySage.GetNominalCode("4000").Fields.Item("NAME").Value));
            // Unknown codes throw rather than return an empty record.
            Assert.ThrowsAny<Exception>(() => MySage.GetNominalCode("4444"));
            Assert.ThrowsAny<Exception>(() => MySage.GetDepartment("77"));
        }

        private static TransactionRecord Receipt(decimal value)
        {
            TransactionRecord receipt = new TransactionRecord();
            receipt.CustomerAccountNumber = "CASH";
            receipt.TransactionType = TransactionTypeEnum.SalesReceipt;
            receipt.TransactionDate = DateTime.Today;
            // Ticks modulo 1000000 keeps the reference to REC plus at most six digits.
            receipt.TransactionReference = "REC" + DateTime.Now.Ticks % 1000000;
            receipt.SecondReference = "Lodgement";
            receipt.BankReference = "1200";
            receipt.GoodsValue = value;
            return receipt;
        }

        [Fact]
        public void SalesReceiptIsPostedWithAPostingNumberAndAuditRows()
        {
            TransactionRecord receipt = Receipt(123.45m);
            DataRecordCollection batch = new DataRecordCollection();
            batch.Add(receipt);

            // On failure the message is the receipt's collected exceptions.
            Assert.True(new SalesLedgerService(null).ImportTransactions(batch), receipt.GetExceptions());

            // ReturnedURN is the header number that the audit split query below uses.
            Assert.True(receipt.ReturnedURN > 0);
            using (OdbcConnection odbc = new OdbcConnection("DRIVER=Sage Line 50 v28;DIR=" + SageL50Shell.Core.Component.SageApplication.CompanyPath + ";UID=manager;PWD=;"))
            {
                odbc.Open();
                // ODBC binds ? placeholders by position, so the parameter's name does not matter.
                OdbcCommand command = new OdbcCommand("SELECT TYPE, NOMINAL_CODE, NET_AMOUNT FROM AUDIT_SPLIT WHERE HEADER_NUMBER = ?", odbc);
                command.Parameters.AddWithValue("header", receipt.ReturnedURN);
                using (OdbcDataReader split = command.ExecuteReader())
                {
                    Assert.True(split.Read());
                    Assert.Equal("SR", split.GetString(0));
                    Assert.Equal("1200", split.GetString(1));
                    // The split is a sales receipt on nominal 1200 for the full value.
                    Assert.Equal(123.45m, split.GetDecimal(2));
                }
            }
        }

        [Fact]
        public void ABatchWithAnInvalidRecordIsRefusedWholeAndACancelStopsTheRun()
        {
            SalesLedgerService service = new SalesLedgerService(null);
            DataRecordCollection batch = new DataRecordCollection { Receipt(10m), Receipt(0m) };
            // The zero-value second receipt fails the whole batch: the valid first record has no
            // errors but gets no URN, so nothing is posted.
            Assert.False(service.ImportTransactions(batch));
            Assert.False(batch[0].HasErrors);
            Assert.Contains("Amount cannot be zero", batch[1].Exceptions[0].InnerException.Message);
            Assert.Equal(0, ((TransactionRecord)batch[0]).ReturnedURN);

            int after = 0;
            // Cancelling in BeforeDataProcessing makes ImportTransactions throw
            // OperationCanceledException, AfterDataProcessing never runs, and the receipt gets no
            // URN.
            service.BeforeDataProcessing += (sender, e) => e.Cancel = true;
            service.AfterDataProcessing += (sender, e) => after++;
            TransactionRecord receipt = Receipt(10m);
            Assert.Throws<OperationCanceledException>(() => service.ImportTransactions(new DataRecordCollection { receipt }));
            Assert.Equal(0, after);
            Assert.Equal(0, receipt.ReturnedURN);
        }
    }
}
