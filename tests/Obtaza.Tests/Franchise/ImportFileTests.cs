/*
 * Imports the supplier CSV under the invoice number derived from its file name, and checks the
 * pending invoice and credit it creates and their totals. A second import of the same rows is
 * refused. A file with an unknown restaurant is aborted and leaves no invoice behind.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using Obtaza.PrideLia.Franchise;
using Obtaza.PrideLia.Franchise.BusinessObjects;
using Obtaza.PrideLia.Franchise.DTS;
using Xunit;

namespace Obtaza.Tests.Franchise
{
    [Collection("Shell component")]
    public class ImportFileTests : FranchiseTestBase
    {
        [Fact]
        public void CsvBecomesPendingInvoiceAndCreditAndIsRefusedTwiceOrWithAnUnknownShop()
        {
            // GetDefaultInvoiceNo turns the file name into "ACC MB 02-01-2024", using the MB
            // narrative prefix.
            FCSupplierInvoice invoice = Import(WriteCsv("ACC_20240102.csv"), MBImportFileManager.GetDefaultInvoiceNo("ACC_20240102.csv"));

            Assert.Equal("ACC MB 02-01-2024", invoice.DocumentNumber);
            FCPendInvoiceCredits documents = new FCPendInvoiceCredits();
            documents.LoadBySupplierInvoice(invoice.SupplierInvoiceID);
            // INV1001 nets 50 + 30 = 80 over two lines; CRN2001 nets -10 over one line.
            Assert.Equal(new[] { "CRN2001 CreditNote -10 1", "INV1001 Invoice 80 2" },
                documents.Select(d => string.Format("{0} {1} {2} {3}", d.DocumentNumber, d.DocumentType, d.TotalNetValue, d.DocumentLines.Count)).OrderBy(s => s));
            // The header's total net is 80 - 10 = 70, compared to two decimal places.
            Assert.Equal(0, FCSupplierInvoices.Fetch(invoice.SupplierInvoiceID).TotalNetValue - 70, 2);

            // WriteCsv rewrites the same file, and the same documents are refused even under
            // another invoice number.
            Exception twice = Assert.Throws<Exception>(() => new MBImportFileManager(WriteCsv("ACC_20240102.csv"), "OTHER").ReadFile());
            Assert.Contains("already imported", twice.Message);

            // The unknown restaurant's question is answered No, which aborts the import.
            Timer timer = new Timer { Interval = 200 };
            timer.Tick += delegate { foreach (Form form in Application.OpenForms.Cast<Form>().Where(f => f.Modal).ToList()) form.Close(); };
            timer.Start();
            // SOH99 is not among the shops set up; only CAM01 is.
            string unknown = "SOH99,INV3001," + _day.ToString("yyyy-MM-dd") + ",1,FOOD,P100,Burger Buns,S,1,5.00,5.00,1.00,20,EUR,";
            Exception aborted = Assert.Throws<Exception>(() => new MBImportFileManager(WriteCsv("ACC_20240103.csv", unknown), "ACC MB 03-01-2024").ReadFile());
            timer.Stop();
            Assert.Contains("aborted", aborted.Message);
            // The aborted import saves no invoice under its number.
            Assert.False(new FCSupplierInvoices().LoadByDocumentNumber("ACC MB 03-01-2024"));
        }
    }
}
