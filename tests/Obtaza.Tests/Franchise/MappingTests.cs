using System.Linq;
using Obtaza.PrideLia.Franchise.BusinessObjects;
using Xunit;

namespace Obtaza.Tests.Franchise
{
    [Collection("Shell component")]
    public class MappingTests : FranchiseTestBase
    {
        [Fact]
        public void MappingIsReappliedToPendingLines()
        {
            FCSupplierInvoice invoice = Import(WriteCsv("ACC_20240102.csv"), "ACC MB 02-01-2024");
            FCPendInvoiceCreditLines lines = new FCPendInvoiceCreditLines();
            lines.LoadPendingBySupplierInvoice(invoice.SupplierInvoiceID);
            Assert.All(lines, l => Assert.Equal("NA -1", l.SageNominalCode + " " + l.SageTaxCode));

            MapAll();

            lines.LoadPendingBySupplierInvoice(invoice.SupplierInvoiceID);
            Assert.Equal(new[] { "P100 5000 1 1 Food Purchases", "P100 5000 1 1 Food Purchases", "P200 5010 1 1 Drink Purchases" },
                lines.Select(l => string.Join(" ", l.ProductCode, l.SageNominalCode, l.SageTaxCode, l.SageDepartment, l.SageNominalDescr)).OrderBy(s => s));
        }
    }
}
