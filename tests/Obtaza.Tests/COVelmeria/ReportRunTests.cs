/*
 * Posts a food sale and an electricity bill for department 1 into the last posted period, runs
 * LoadSageData and saves a standard profit and loss layout. It then renders that layout for the
 * period and department through ReportViewControl and HTMLReportBuilder, and checks the department
 * heading and the first figure of two rows. The order is needed: the postings come before
 * LoadSageData, and InitializeControl must run before view.TheReport is handed to the HTML
 * builder. Cell reads one figure out of the generated HTML.
 */
using System.Text.RegularExpressions;
using Obtaza.SageLink;
using Obtaza.SageLink.Collections;
using Sales = Obtaza.SageLink.ObjectStore.SalesLedger;
using Purchase = Obtaza.SageLink.ObjectStore.PurchaseLedger;
using Obtaza.PrideLia.COVelmeria;
using Obtaza.PrideLia.COVelmeria.Controls;
using Obtaza.PrideLia.COVelmeria.ObjectStore.BusinessObjects;
using Obtaza.PrideLia.COVelmeria.Report;
using Xunit;

namespace Obtaza.Tests.COVelmeria
{
    [Collection("Shell component")]
    public class ReportRunTests : COVelmeriaTestBase
    {
        [Fact]
        public void DepartmentReportForAPeriodGivesItsFiguresAsHtml()
        {
            SagePeriod period = LastPostedPeriod;
            // The date is one day after the period starts, so the postings fall inside the
            // reported period.
            PostFoodSaleAndElectricity(period.PeriodStartDate.AddDays(1));
            LoadSageData();
            NLReport report = SaveStandardProfitAndLoss();
            ReportCriteria criteria = new ReportCriteria();
            criteria.NLReport = NLReports.Fetch(report.ReportID);
            criteria.StartPeriod = period.PeriodNo;
            criteria.Department = "1";
            criteria.ShowZeroValues = true;

            ReportViewControl view = new ReportViewControl();
            view.InitializeControl(criteria);
            string html = HTMLReportBuilder.GenerateHTMLReport(criteria, view.TheReport);

            // The expected figures are summed from the splits rather than fixed at 250.00 and
            // 40.00, so the check holds whatever else is already posted to those codes for
            // department 1 in that period.
            decimal food = SumOfSplits("4000", "1", period);
            decimal electricity = SumOfSplits("7200", "1", period);
            Assert.Contains("[1] Camden", html);
            // N2 gives group separators and two decimals in the current culture, e.g. 1250m
            // becomes "1,250.00" under an English culture.
            Assert.Equal(food.ToString("N2"), Cell(html, "Food Sales"));
            Assert.Equal(electricity.ToString("N2"), Cell(html, "Premises"));
        }

        /// <summary>A sale of 250.00 to food sales and a 40.00 electricity bill, department 1, posted into Sage.</summary>
        private static void PostFoodSaleAndElectricity(System.DateTime date)
        {
            Sales.TransactionRecord sale = new Sales.TransactionRecord { CustomerAccountNumber = "CASH", TransactionType = TransactionTypeEnum.SalesInvoice, TransactionDate = date,
                TransactionReference = "FOOD", NominalCode = "4000", Department = "1", TaxCode = "1", GoodsValue = 250m };
            DataRecordCollection sales = new DataRecordCollection { sale };
            Assert.True(new Obtaza.PrideLia.SageLink.SalesLedgerService(null).ImportTransactions(sales), sale.GetExceptions());
            Purchase.TransactionRecord bill = new Purchase.TransactionRecord { SupplierAccountNumber = "FOOD01", TransactionType = TransactionTypeEnum.Invoice, TransactionDate = date, TransactionReference = "ELEC" };
            // On the purchase side CostCentre carries the department, as Department does on the
            // sale.
            bill.NominalAnalysis.Add(new Purchase.NominalAnalysisRecord { NominalAccount = "7200", CostCentre = "1", TaxCode = "1", GoodsValue = 40m });
            DataRecordCollection bills = new DataRecordCollection { bill };
            Assert.True(new Obtaza.SageLine50.Data.PurchaseLedger.TransactionService(null).ImportTransactions(bills), bill.GetExceptions());
        }

        /// <summary>The first figure (the "Month" column) of the item's row.</summary>
        private static string Cell(string html, string item)
        {
            // The pattern needs the item's name, its closing td, optional whitespace and then the
            // next value cell, and group 1 takes the text up to the next '<'. With no match the
            // result is an empty string, so a missing row fails the assertion instead of throwing.
            return Regex.Match(html, item + "</td>\\s*<td class=\"RepChartOfAccValue\">([^<]*)</td>").Groups[1].Value;
        }
    }
}
