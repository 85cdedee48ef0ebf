using System.Text.RegularExpressions;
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
            LoadSageData();
            NLReport report = SaveStandardProfitAndLoss();
            SagePeriod period = LastPostedPeriod;
            ReportCriteria criteria = new ReportCriteria();
            criteria.NLReport = NLReports.Fetch(report.ReportID);
            criteria.StartPeriod = period.PeriodNo;
            criteria.Department = "1";
            criteria.ShowZeroValues = true;

            ReportViewControl view = new ReportViewControl();
            view.InitializeControl(criteria);
            string html = HTMLReportBuilder.GenerateHTMLReport(criteria, view.TheReport);

            decimal food = SumOfSplits("4000", "1", period);
            decimal electricity = SumOfSplits("7200", "1", period);
            Assert.Contains("[1] Camden", html);
            Assert.Equal(food == 0 ? "-" : food.ToString("N2"), Cell(html, "Food Sales"));
            Assert.Equal(electricity == 0 ? "-" : electricity.ToString("N2"), Cell(html, "Premises"));
        }

        /// <summary>The first figure (the "Month" column) of the item's row.</summary>
        private static string Cell(string html, string item)
        {
            return Regex.Match(html, item + "</td>\\s*<td class=\"RepChartOfAccValue\">([^<]*)</td>").Groups[1].Value;
        }
    }
}
