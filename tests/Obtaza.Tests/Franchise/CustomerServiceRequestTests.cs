/*
 * Imports the shared supplier CSV and raises one query request per document, each with a quantity
 * query on its first line. It closes the INV1001 request, then sends the support mail. The test
 * checks that only the still-open CRN2001 request is mailed and marked logged. The mail is picked
 * from the mailbox's "new" folder by a note made unique with a GUID.
 */
using System;
using System.IO;
using System.Linq;
using Obtaza.PrideLia;
using Obtaza.PrideLia.Franchise;
using Obtaza.PrideLia.Franchise.BusinessObjects;
using Xunit;

namespace Obtaza.Tests.Franchise
{
    [Collection("Shell component")]
    public class CustomerServiceRequestTests : FranchiseTestBase
    {
        [Fact]
        public void RequestsAreRaisedOneIsClosedAndTheOpenOneIsLoggedByMail()
        {
            // Points the mail settings at a file in this test's own folder.
            Environment.SetEnvironmentVariable("OBTAZA_MAIL_SETTINGS", Path.Combine(_folder, "Mail.settings"));
            Obtaza.PrideLia.DemoHelper.CreateObtazaUtilitySettingsFile();
            Obtaza.PrideLia.ComponentManager.ParameterInfo.EnableMailIntegration = true;
            FCSupplierInvoice invoice = Import(WriteCsv("ACC_20240102.csv"), "ACC MB 02-01-2024");
            // The GUID makes the note unique, so the mail can be found even if the mailbox holds
            // mails from other runs.
            string note = "Short delivery " + Guid.NewGuid().ToString("N");

            // As the request wizard builds them: one request per ticked document, a line per ticked line.
            FCQueryTransactions requests = new FCQueryTransactions();
            // The CSV holds two documents, INV1001 and CRN2001, so two requests are built.
            foreach (IDocument document in invoice.Documents)
            {
                FCQueryTransaction request = requests.AddNew();
                request.SupplierInvoiceID = document.SupplierInvoiceID;
                request.ShopID = document.ShopID;
                request.SupplierCode = document.SupplierCode;
                request.DocumentTypeID = document.DocumentTypeID;
                request.DocumentNumber = document.DocumentNumber;
                request.Document = document;
                request.QueryNotes = note + " " + document.DocumentNumber;
                // Only each document's first line is queried.
                IDocumentLine documentLine = document.DocumentLines[0];
                FCQueryTransactionLine line = request.Lines.AddNew();
                line.LineNumber = documentLine.LineNumber;
                line.ProductCode = documentLine.ProductCode;
                line.DocumentLine = documentLine;
                line.ParentQueryTransaction = request;
                line.QueryType = QueryTypeEnum.Quantity;
                line.QueryNotes = "Two boxes missing";
            }
            // RefreshQueryInfo reloads the invoice's requests after the save; both are pending.
            requests.SaveCollections();
            invoice.RefreshQueryInfo();
            Assert.Equal(2, invoice.QueryTransactions.PendingCount);

            // Closing INV1001 leaves CRN2001 as the only open request.
            invoice.QueryTransactions.First(q => q.DocumentNumber == "INV1001").CloseQuery("Credited by phone");
            invoice.RefreshQueryInfo();
            // Logging mails the open request only, and stamps only that one logged.
            Assert.True(DocumentQueryEMailService.SendMartinBrowerSupportMail(invoice));

            invoice.RefreshQueryInfo();
            // The count drops to 0 while CRN2001 stays open, so a request that is either logged or
            // closed no longer counts as pending.
            Assert.Equal(0, invoice.QueryTransactions.PendingCount);
            Assert.Equal(new[] { "CRN2001 logged open", "INV1001 closed" },
                invoice.QueryTransactions.Select(q => q.DocumentNumber + (q.IsLogged ? " logged" : "") + (q.IsClosed ? " closed" : " open")).OrderBy(s => s));
            string mailbox = Path.Combine(Environment.GetEnvironmentVariable("SMTP_MAILBOX") ?? "/tmp/obtaza-mailbox", "new");
            // Single with a predicate requires exactly one mail to carry CRN2001's note.
            string mail = Directory.GetFiles(mailbox).Select(File.ReadAllText).Single(m => m.Contains(note + " CRN2001"));
            Assert.DoesNotContain(note + " INV1001", mail);
        }
    }
}
