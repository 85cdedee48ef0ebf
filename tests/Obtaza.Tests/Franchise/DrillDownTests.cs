/*
 * Imports and maps the supplier CSV, lists it by date range, and then checks drill-down tables.
 * Those tables are built per invoice, by document type, and by pending date range. Each row is
 * compared as nominal code, department, tax code, net value and tax value, formatted and sorted.
 */
using System.Data;
using System.Linq;
using Obtaza.PrideLia.Franchise.BusinessObjects;
using Obtaza.PrideLia.Franchise.DrillDown;
using Xunit;

namespace Obtaza.Tests.Franchise
{
    [Collection("Shell component")]
    public class DrillDownTests : FranchiseTestBase
    {
        [Fact]
        public void InvoicesAreListedAndDrilledDownByNominalDepartmentAndTax()
        {
            FCSupplierInvoice invoice = Import(WriteCsv("ACC_20240102.csv"), "ACC MB 02-01-2024");
            MapAll();

            FCSupplierInvoices invoices = new FCSupplierInvoices();
            invoices.Load(_day.AddDays(-1), _day.AddDays(1), "");
            Assert.Equal("ACC MB 02-01-2024", invoices.Single().DocumentNumber);

            DataTable all = DrillDownManager.GetDrillDown(invoice, DocumentTypeFilterEnmu.AllTransactions);
            // The 5000 row combines buns 50.00 with the credit's -10.00 (tax 10.00 - 2.00 = 8.00);
            // cola syrup goes to 5010 through its product mapping.
            Assert.Equal(new[] { "5000 1 1 40.00 8.00", "5010 1 1 30.00 6.00" }, Rows(all));
            // Credit-only keeps just CRN2001's line, at its negative values.
            Assert.Equal(new[] { "5000 1 1 -10.00 -2.00" }, Rows(DrillDownManager.GetDrillDown(invoice, DocumentTypeFilterEnmu.CreditNoteOnly)));
            Assert.Equal(Rows(all), Rows(DrillDownManager.GetDrillDown(PostedFilterEnum.Pending, _day, _day, "")));
            // A range starting the day after the documents holds no pending lines.
            Assert.Empty(Rows(DrillDownManager.GetDrillDown(PostedFilterEnum.Pending, _day.AddDays(1), _day.AddDays(2), "")));
        }

        private static string[] Rows(DataTable table)
        {
            // Sorting the formatted rows makes the comparison independent of the table's row
            // order.
            return table.Rows.Cast<DataRow>().Select(r => string.Format("{0} {1} {2} {3:0.00} {4:0.00}",
                r["SageNominalCode"], r["SageDepartment"], r["SageTaxCode"], r["LineNetValue"], r["LineTaxValue"])).OrderBy(s => s).ToArray();
        }
    }
}
