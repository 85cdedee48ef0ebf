/*
 * Writes one CSV log and one HTML log into a fresh temporary folder and checks that each format
 * lists only its own file. It then opens the viewer on that folder and checks the entry list and
 * the type filter. Finally it triggers the three open actions: double-clicking the log, and
 * clicking the file name and the folder. Those actions are checked through the lines recorded in
 * the file that OBTAZA_OPENED names. A timer closes any modal box they raise, so the UI steps
 * cannot block the test thread.
 */
using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Obtaza.Diagnostics.v2;
using Obtaza.Diagnostics.v2.Forms;
using Obtaza.Diagnostics.v2.LogFile;
using Obtaza.Tests.Core;
using Xunit;

namespace Obtaza.Tests.Diagnostics
{
    public class LogViewerTests
    {
        [Fact]
        public void Viewer_ListsLogFiles_OpensOne_FiltersEntriesByType_OpensTheFileAndItsFolder()
        {
            // A GUID-named folder means LoadLogFiles sees only the two logs written here, so each
            // Single() below can hold.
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

            // LoadLogFiles filters by format: with one file of each kind in the folder, each call
            // returns exactly one, and FileName is the job name without its extension.
            Assert.Equal("CsvJob", LogFileServices.LoadLogFiles(LogFileTypeEnum.CSVFormat, folder).Single().FileName);
            Assert.Equal("HtmlJob", LogFileServices.LoadLogFiles(LogFileTypeEnum.HTMLFormat, folder).Single().FileName);

            LogFileServices.OpenLogFileViewer(LogFileTypeEnum.HTMLFormat, folder);
            // OpenLogFileViewer returns no form, so the last LogViewerForm in
            // Application.OpenForms is taken as the one just opened.
            Form form = Application.OpenForms.OfType<LogViewerForm>().Last();
            try
            {
                // Lets queued window messages run before the controls are read.
                Application.DoEvents();
                ListView entries = (ListView)form.Controls.Find("entriesListView", true).Single();
                ComboBox typeFilter = (ComboBox)form.Controls.Find("typeFilterComboBox", true).Single();
                // Three rows: the info, warning and error entries written above.
                Assert.Equal(3, entries.Items.Count);

                typeFilter.SelectedItem = "Error";
                // With "Error" selected, only the error entry remains; its message text is in
                // SubItems[3].
                Assert.Equal("Posting failed", entries.Items.Cast<ListViewItem>().Single().SubItems[3].Text);

                // The double-clicked log, and the file name and folder shown beside it, open with
                // the system's program (the xdg-open stand-in records what it was asked to open; other
                // tests may write there too, so only the lines of this folder count).
                string opened = Environment.GetEnvironmentVariable("OBTAZA_OPENED") ?? "/tmp/obtaza-opened.log";
                // Keeps only the recorded lines that contain this test's folder path, and gives an
                // empty array until the record file exists.
                Func<string[]> mine = () => File.Exists(opened) ? File.ReadAllLines(opened).Where(l => l.Contains(folder)).ToArray() : new string[0];
                Timer closer = new Timer { Interval = 200 };
                // ToList copies the modal forms first, because closing a form changes
                // Application.OpenForms during the loop.
                closer.Tick += delegate { foreach (Form box in Application.OpenForms.Cast<Form>().Where(f => f.Modal).ToList()) box.Close(); };
                closer.Start();
                DataGridView view = FormControls.All(form).OfType<DataGridView>().Single();
                // OnCellDoubleClick is protected, so it is reached through reflection; the cell is
                // row 0 of the first visible column.
                typeof(DataGridView).GetMethod("OnCellDoubleClick", BindingFlags.NonPublic | BindingFlags.Instance)
                    .Invoke(view, new object[] { new DataGridViewCellEventArgs(view.Columns.Cast<DataGridViewColumn>().First(c => c.Visible).Index, 0) });
                foreach (string label in new[] { "fileNameLabel", "fileLocationLabel" })
                    typeof(Control).GetMethod("OnClick", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(form.Controls.Find(label, true).Single(), new object[] { EventArgs.Empty });
                // Polls for up to 50 × 100 ms = 5 s until three lines of this folder have been
                // recorded.
                for (int i = 0; i < 50 && mine().Length < 3; i++) System.Threading.Thread.Sleep(100);
                string log = "xdg-open " + Directory.GetFiles(folder, "*.html").Single();
                closer.Dispose();
                // The three stand-in processes run side by side, so their lines come in any order.
                Assert.Equal(new[] { "xdg-open " + folder, log, log }, mine().OrderBy(l => l.Length));
            }
            finally
            {
                // Closing in finally keeps a failed assertion from leaving the viewer in
                // Application.OpenForms for later tests.
                form.Close();
            }
        }
    }
}
