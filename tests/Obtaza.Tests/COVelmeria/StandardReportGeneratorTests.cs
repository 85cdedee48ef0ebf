/*
 * Builds the per-department workbook for a saved standard profit and loss layout and checks its
 * worksheets. A shell script set as the spreadsheet program writes the path it is asked to open
 * into opened.txt, and that is how the test finds the workbook once BuildReport returns. Two more
 * shops named Camden are saved so that sheet names collide. The assertions require one worksheet
 * per Sage department, one named Camden, one named Camden (3) and no repeated name.
 */
using System.IO;
using System.Linq;
using System.Xml;
using Obtaza.PrideLia;
using Obtaza.PrideLia.BusinessObjects;
using Obtaza.PrideLia.COVelmeria;
using Obtaza.PrideLia.COVelmeria.Forms;
using Obtaza.PrideLia.COVelmeria.Report;
using Xunit;

namespace Obtaza.Tests.COVelmeria
{
    [Collection("Shell component")]
    public class StandardReportGeneratorTests : COVelmeriaTestBase
    {
        [Fact]
        public void WorkbookHasASheetPerDepartmentAndIsOpened()
        {
            LoadSageData();
            ReportCriteria criteria = new ReportCriteria();
            criteria.NLReport = SaveStandardProfitAndLoss();
            // The menu entry's form offers the reports saved as standard (it throws when there is none).
            new ReportRunForm().InitializeForm(ReportTypeEnum.ProfitAndLoss, true);
            criteria.StartPeriod = LastPostedPeriod.PeriodNo;
            criteria.IsEvdeViasMRIReport = true;
            // The spreadsheet program: a script that notes the file it is asked to open.
            string opened = Path.Combine(_folder, "opened.txt");
            string excel = Path.Combine(_folder, "excel.sh");
            // The target path is single-quoted inside the script so spaces in the temp folder do
            // not split it. Echo adds a newline, which is trimmed when the file is read back.
            File.WriteAllText(excel, "#!/bin/sh\necho \"$1\" > '" + opened + "'\n");
            // The script is made executable, and the chmod is waited for, before the generator can
            // launch it.
            System.Diagnostics.Process.Start("chmod", "+x " + excel).WaitForExit();
            UserSettings.ExcelProgramPath = excel;
            // Soho and Leeds are run by shops also named Camden, so three sheets want that name.
            foreach (string department in new[] { "2", "3" })
            {
                SysShop shop = Obtaza.PrideLia.ComponentManager.Shops.AddNew();
                shop.ShopCode = "CAM0" + department;
                shop.ShopName = "Camden";
                shop.SageDepartment = department;
                shop.McDVPNSetDefaults();
                shop.McDVPNDataFolder = "McData";
            }
            Assert.True(Obtaza.PrideLia.ComponentManager.Shops.UpdateAll());

            EvdeViaReportGenerator generator = new EvdeViaReportGenerator(criteria);

            Assert.True(generator.BuildReport(), generator.Errors.Count > 0 ? generator.Errors[0].ErrorMessage : null);
            // The script runs as its own process, so this waits up to 50 × 100 ms = 5 s for the
            // file to appear.
            for (int i = 0; i < 50 && !File.Exists(opened); i++) System.Threading.Thread.Sleep(100);
            string workbook = File.ReadAllText(opened).Trim();
            XmlDocument xml = new XmlDocument();
            xml.Load(workbook);
            XmlNamespaceManager ns = new XmlNamespaceManager(xml.NameTable);
            ns.AddNamespace("ss", "urn:schemas-microsoft-com:office:spreadsheet");
            Assert.Equal(SageService.SageDepartments.Count, xml.SelectNodes("//ss:Worksheet", ns).Count);
            Assert.NotNull(xml.SelectSingleNode("//ss:Worksheet[@ss:Name='Camden']", ns));
            Assert.NotNull(xml.SelectSingleNode("//ss:Worksheet[@ss:Name='Camden (3)']", ns));
            // A count of distinct names equal to the department count means no two sheets share a
            // name.
            Assert.Equal(SageService.SageDepartments.Count, xml.SelectNodes("//ss:Worksheet/@ss:Name", ns).Cast<XmlNode>().Select(n => n.Value).Distinct().Count());
        }
    }
}
