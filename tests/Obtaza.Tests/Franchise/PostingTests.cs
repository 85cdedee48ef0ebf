/*
 * Imports and maps the CSV, prepares postings for the documents' day, and posts them. It reads the
 * ledger's headers for FOOD01 over ODBC before and after, then checks the new headers and their
 * amounts. It also checks the posting URNs, the pending count and the invoice's posted status.
 */
using System.Collections.Generic;
using System.Data.Odbc;
using Obtaza.PrideLia.Franchise.BusinessObjects;
using Obtaza.PrideLia.Franchise.SageLink;
using Xunit;

namespace Obtaza.Tests.Franchise
{
    [Collection("Shell component")]
    public class PostingTests : FranchiseTestBase
    {
        [Fact]
        public void PendingDocumentsArePostedToSageAsPurchaseInvoiceAndCredit()
        {
            FCSupplierInvoice invoice = Import(WriteCsv("ACC_20240102.csv"), "ACC MB 02-01-2024");
            MapAll();
            // Headers written before this test are counted, so they can be removed from the later
            // list.
            int before = SageHeaders().Count;

            TransactionService service = new TransactionService(_day, _day, "");
            service.PrepareForPostings();
            // One posting for the invoice and one for the credit.
            Assert.Equal(2, service.Postings.Count);
            Assert.True(service.PostPendingTransaction());

            List<string> posted = SageHeaders();
            posted.RemoveRange(0, before);
            // The invoice posts 50 + 30 = 80.00 net and 10 + 6 = 16.00 tax; the credit posts as
            // positive 10.00 and 2.00. Both use the supplier invoice's number as their reference.
            Assert.Equal(new[] { "PI 80.00 16.00 ACC MB 02-01-2024", "PC 10.00 2.00 ACC MB 02-01-2024" }, posted);
            FCSupplierInvoicePostings postings = new FCSupplierInvoicePostings();
            postings.LoadBySupplierInvoice(invoice.SupplierInvoiceID);
            // Every posting received a URN from the ledger.
            Assert.All(postings, p => Assert.True(p.PostedURN > 0));
            Assert.Equal(0, FCSupplierInvoices.CountPending(invoice.SupplierInvoiceID));
            FCPostInvoiceCredits documents = new FCPostInvoiceCredits();
            Assert.True(documents.LoadBySupplierInvoice(invoice.SupplierInvoiceID));
            Assert.Equal(2, documents.Count);
            Assert.Equal(Obtaza.PrideLia.Franchise.DocumentPostedStatusEnum.Posted, FCSupplierInvoices.Fetch(invoice.SupplierInvoiceID).PostedStatus);
        }

        /// <summary>The stand-in company's headers on the central billing supplier, in posting order.</summary>
        private static List<string> SageHeaders()
        {
            List<string> headers = new List<string>();
            using (OdbcConnection sage = new OdbcConnection("DRIVER={Sage Line 50 v28};DIR=.;UID=manager;PWD=;"))
            {
                sage.Open();
                // Ordering by header_number lists headers in posting order, so this test's headers
                // come last.
                OdbcDataReader reader = new OdbcCommand("select type, net_amount, tax_amount, inv_ref from audit_header where account_ref = 'FOOD01' order by header_number", sage).ExecuteReader();
                while (reader.Read())
                    headers.Add(string.Format("{0} {1:0.00} {2:0.00} {3}", reader[0], reader[1], reader[2], reader[3]));
            }
            return headers;
        }
    }
}
