using System;
using System.IO;
using System.Windows.Forms;
using Obtaza.Diagnostics.v2;
using Obtaza.Diagnostics.v2.Forms;
using Obtaza.Diagnostics.v2.LogFile;

namespace ObtazaDiagnosticsExample
{
    /// <summary>
    /// Writes a run's log as HTML and as CSV into the example's own log folder, lists the logs the
    /// folder holds, and opens the log viewer on it.
    /// </summary>
    public static class Program
    {
        [STAThread]
        public static void Main()
        {
            string logFolder = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Logs");
            WriteLog(new HTMLLogFile(logFolder, true));
            WriteLog(new CSVLogFile(logFolder, true));

            foreach (LogFileTypeEnum type in new[] { LogFileTypeEnum.HTMLFormat, LogFileTypeEnum.CSVFormat })
                foreach (LogFile log in LogFileServices.LoadLogFiles(type, logFolder))
                    Console.WriteLine("{0:dd/MM/yyyy HH:mm:ss}  {1}", log.FileDateTime, log.FullFileName);

            Application.EnableVisualStyles();
            LogViewerForm viewer = new LogViewerForm();
            viewer.InitializeForm(LogFileTypeEnum.HTMLFormat, logFolder);
            Application.Run(viewer);
        }

        /// <summary>
        /// The entries of a small import run: each kind of entry the log files write.
        /// </summary>
        private static void WriteLog(LogFileBase log)
        {
            log.InitializeFile(typeof(Program).Assembly);
            log.WriteInfoEntry("Import started", "Import");
            log.WriteCommentEntry("3 shops to read", "Import");
            log.WriteWarningEntry("Shop 12 has no sales for the day", "ReadShop");
            try
            {
                throw new InvalidDataException("Line 7: the date 31/02/2026 is not a date");
            }
            catch (Exception ex)
            {
                log.WriteErrorEntry(ex, "ReadLine");
            }
            log.WriteSeparator();
            log.WriteInfoEntry("Import finished", "Import");
            log.FinalizeFile();
        }
    }
}
