using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Obtaza.Diagnostics.v2;
using Obtaza.Diagnostics.v2.Forms;
using Obtaza.Diagnostics.v2.LogFile;
using Xunit;

namespace Obtaza.Tests.Diagnostics
{
    public class LogViewerTests
    {
        [Fact]
        public void Viewer_ListsLogFiles_OpensOne_FiltersEntriesByType()
        {
            string folder = Path.Combine(Path.GetTempPath(), "logviewer_" + Guid.NewGuid().ToString("N"));
            CSVLogFile csv = new CSVLogFile(folder, true);
            csv.InitializeFile("CsvJob");
            csv.FinalizeFile();
            HTMLLogFile html = new HTMLLogFile(folder);
            html.InitializeFile("HtmlJob");
            html.WriteInfoEntry("Started");
            html.WriteWarningEntry("Shop 12 has no sales");
            html.WriteErrorEntry("Posting failed", "Post");
            html.FinalizeFile();

            Assert.Equal("CsvJob", LogFileServices.LoadLogFiles(LogFileTypeEnum.CSVFormat, folder).Single().FileName);
            Assert.Equal("HtmlJob", LogFileServices.LoadLogFiles(LogFileTypeEnum.HTMLFormat, folder).Single().FileName);

            LogFileServices.OpenLogFileViewer(LogFileTypeEnum.HTMLFormat, folder);
            Form form = Application.OpenForms.OfType<LogViewerForm>().Last();
            try
            {
                Application.DoEvents();
                ListView entries = (ListView)form.Controls.Find("entriesListView", true).Single();
                ComboBox typeFilter = (ComboBox)form.Controls.Find("typeFilterComboBox", true).Single();
                Assert.Equal(3, entries.Items.Count);

                typeFilter.SelectedItem = "Error";
                Assert.Equal("Posting failed", entries.Items.Cast<ListViewItem>().Single().SubItems[3].Text);
            }
            finally
            {
                form.Close();
            }
        }
    }
}
