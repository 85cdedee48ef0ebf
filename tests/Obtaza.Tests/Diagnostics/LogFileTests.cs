/*
 * Writes the same info and error entries through a CSV log and an HTML log into a fresh temp
 * folder. It then checks each file's extension, header, error line and error total.
 */
using System;
using System.IO;
using Obtaza.Diagnostics.v2.LogFile;
using Xunit;

namespace Obtaza.Tests.Diagnostics
{
    public class LogFileTests
    {
        [Fact]
        public void EachFormat_WritesHeaderEntriesAndFooter()
        {
            string folder = Path.Combine(Path.GetTempPath(), "logfiles_" + Guid.NewGuid().ToString("N"));
            LogFileBase[] logs = { new CSVLogFile(folder, true), new HTMLLogFile(folder, true) };
            foreach (LogFileBase log in logs)
            {
                log.InitializeFile("Import", "1.0", string.Empty);
                log.WriteInfoEntry("Started");
                log.WriteErrorEntry("Line 3, bad <date>", "ReadLine");
                log.FinalizeFile();
            }

            string csv = File.ReadAllText(logs[0].LogFilePath), html = File.ReadAllText(logs[1].LogFilePath);
            Assert.EndsWith(".csv", logs[0].LogFilePath);
            Assert.Contains("No,Time,Type,Message,ProcessName,Additional Notes", csv);
            // The CSV writer replaces the message's comma with a space, so "3, bad" becomes "3
            // bad" with two spaces.
            Assert.Contains(",Error,Line 3  bad <date>,ReadLine,", csv);
            Assert.Contains("Total Errors: 1", csv);
            Assert.EndsWith(".html", logs[1].LogFilePath);
            Assert.Contains("<title>Import</title>", html);
            Assert.Contains("function filterTable(type)", html);
            // The HTML log keeps the comma but escapes < and > as entities.
            Assert.Contains("<td>Line 3, bad &lt;date&gt;</td>", html);
            Assert.Contains("<td>Total Errors:</td>", html);
            Assert.EndsWith("</html>" + Environment.NewLine, html);
        }
    }
}
