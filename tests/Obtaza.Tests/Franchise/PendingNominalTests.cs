/*
 * Changes one pending line's nominal code the way Manage Nominal Details does, and keeps the
 * mapped value as its original. It re-runs the pending mapping, then checks that only that line
 * keeps the new nominal code.
 */
using System.Linq;
using Obtaza.PrideLia.Franchise;
using Obtaza.PrideLia.Franchise.BusinessObjects;
using Xunit;

namespace Obtaza.Tests.Franchise
{
    [Collection("Shell component")]
    public class PendingNominalTests : FranchiseTestBase
    {
        [Fact]
        public void PendingLineNominalIsChangedAndSurvivesRemapping()
        {
            FCSupplierInvoice invoice = Import(WriteCsv("ACC_20240102.csv"), "ACC MB 02-01-2024");
            MapAll();
            FCPendInvoiceCreditLines lines = new FCPendInvoiceCreditLines();
            lines.LoadPendingBySupplierInvoice(invoice.SupplierInvoiceID);

            // As Manage Nominal Details applies a new nominal picked for a line.
            FCPendInvoiceCreditLine line = lines.First(l => l.InvoiceCreditNumber == "INV1001" && l.ProductCode == "P100");
            // Keeps the mapped 5000 as the original before overwriting it.
            line.OriginalSageNominalCode = line.SageNominalCode;
            line.SageNominalCode = "7500";
            line.SageNominalDescr = "Cleaning";
            line.Update();
            // Remapping runs after the change, to show the hand-set code is not replaced.
            TransactionManager.RefreshPeningMapping();

            lines.LoadPendingBySupplierInvoice(invoice.SupplierInvoiceID);
            // Only the edited line has an original code; for the others, Trim drops the trailing
            // space that the empty original leaves.
            Assert.Equal(new[] { "CRN2001 P100 5000", "INV1001 P100 7500 5000", "INV1001 P200 5010" },
                lines.Select(l => (l.InvoiceCreditNumber + " " + l.ProductCode + " " + l.SageNominalCode + " " + l.OriginalSageNominalCode).Trim()).OrderBy(s => s));
        }
    }
}
