/*
 * Saves a profit and loss layout whose single item covers nominal codes 4000 to 4099 and runs
 * ReportValidatorService on it. It then checks both the nominal codes the service reports and the
 * row count of the exceptions dialog it shows.
 */
using System.Linq;
using System.Windows.Forms;
using Obtaza.PrideLia.COVelmeria;
using Obtaza.PrideLia.COVelmeria.Forms;
using Obtaza.PrideLia.COVelmeria.ObjectStore.BusinessObjects;
using Obtaza.Tests.Core;
using Xunit;

namespace Obtaza.Tests.COVelmeria
{
    [Collection("Shell component")]
    public class ReportValidationTests : COVelmeriaTestBase
    {
        [Fact]
        public void NominalCodesMissingFromTheLayoutAreListed()
        {
            NLReport report = new NLReports().AddNew(ReportTypeEnum.ProfitAndLoss);
            report.Name = "Sales only";
            NLReportGroup group = report.Groups.AddNew();
            group.GroupName = "Sales";
            NLReportGroupItem item = group.Items.AddNew();
            item.ItemName = "Food and Drink";
            item.NominalCodeLow = "4000";
            item.NominalCodeHigh = "4099";
            report.Update();

            // The exceptions dialog is modal: note the rows its grid shows, then close it.
            int gridRows = -1;
            // A Windows Forms timer ticks on the UI thread, so it keeps firing inside the modal
            // dialog's message loop while VlidateReport is blocked.
            Timer timer = new Timer { Interval = 200 };
            timer.Tick += (s, e) =>
            {
                ReportValidatorServiceExceptionForm form = Application.OpenForms.OfType<ReportValidatorServiceExceptionForm>().FirstOrDefault();
                if (form == null) return;
                // The timer is stopped before the dialog is closed, so later ticks do not look
                // again. If the dialog never appears, gridRows stays -1 and the last assertion
                // fails.
                timer.Stop();
                gridRows = FormControls.All(form).OfType<Xceed.Grid.GridControl>().First().DataRows.Count;
                form.Close();
            };
            timer.Start();
            ReportValidatorService service = new ReportValidatorService();

            Assert.False(service.VlidateReport(report, 1, true));
            // The codes are compared as a sorted sequence, so the order in which the service
            // reports them does not matter.
            Assert.Equal(new[] { 4900, 5000, 5010, 7000, 7100, 7200, 7500 }, service.Exceptions.Select(x => x.NominalCode).OrderBy(x => x));
            Assert.Equal(7, gridRows);
        }
    }
}
