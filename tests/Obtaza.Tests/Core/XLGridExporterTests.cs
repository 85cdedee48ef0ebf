/*
 * Exports a one-warning ImportWarningGrid with XLGridExporter and reads the file back as
 * SpreadsheetML to find the worksheet name and the warning's cell. It then checks that the script
 * set as the spreadsheet program was asked to open that same file.
 */
using System.IO;
using System.Xml;
using Obtaza.PrideLia;
using Obtaza.PrideLia.UI.Grids;
using Xunit;

namespace Obtaza.Tests.Core
{
    [Collection("Shell component")]
    public class XLGridExporterTests : CoreTestBase
    {
        [Fact]
        public void GridIsWrittenAsSpreadsheetMLAndOpened()
        {
            // The Excel stand-in: a script that records the file it is asked to open.
            string excel = Path.Combine(_folder, "excel.sh");
            // $0 is the script's own path, so the argument is written to excel.sh.opened beside
            // it, the file polled for below.
            File.WriteAllText(excel, "#!/bin/sh\necho \"$1\" > \"$0.opened\"\n");
            System.Diagnostics.Process.Start("chmod", "+x " + excel).WaitForExit();
            UserSettings.ExcelProgramPath = excel;

            ImportWarningGrid grid = new ImportWarningGrid();
            // The grid's Name becomes the worksheet name checked below.
            grid.Name = "Warnings";
            grid.InitializeGrid();
            ProcessWarnings warnings = new ProcessWarnings();
            warnings.Add(new ProcessWarning(4, "Zero amount"));
            grid.RefreshGrid(warnings);
            string file = Path.Combine(_folder, "Warnings.xml");

            new XLGridExporter().ExportExcelXML(grid, file);

            XmlDocument xml = new XmlDocument();
            xml.Load(file);
            XmlNamespaceManager ns = new XmlNamespaceManager(xml.NameTable);
            ns.AddNamespace("ss", "urn:schemas-microsoft-com:office:spreadsheet");
            Assert.Equal("Warnings", xml.SelectSingleNode("/ss:Workbook/ss:Worksheet/@ss:Name", ns).Value);
            Assert.NotNull(xml.SelectSingleNode("//ss:Row/ss:Cell/ss:Data[.='Zero amount']", ns));
            // Waits up to 50 × 100 ms = 5 s for the separately started script to write its file.
            for (int i = 0; i < 50 && !File.Exists(excel + ".opened"); i++) System.Threading.Thread.Sleep(100);
            Assert.Equal(file, File.ReadAllText(excel + ".opened").Trim());
        }
    }
}
