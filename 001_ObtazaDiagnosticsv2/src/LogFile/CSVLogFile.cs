/*
 * Produces a comma-separated log: a plain header with process details and a column-title row, one
 * comma-joined line per entry, separator lines numbered 0, and a plain footer with end time,
 * elapsed seconds and entry counts. The timing and count fields come from LogFileBase. CleanValue
 * removes commas and line breaks from free text so that each entry keeps exactly six fields on one
 * line.
 */
using System;
using System.Text;
using Obtaza.Diagnostics.v2;
using Obtaza.CodeBase.v2;
using System.Xml.Serialization;
using Obtaza.Diagnostics.v2.Properties;

namespace Obtaza.Diagnostics.v2.LogFile {
    public class CSVLogFile : LogFileBase {

        public CSVLogFile() : this(String.Empty, false) {
        }
        public CSVLogFile(String logFolderPath) : this(logFolderPath, false) {
        }

        public CSVLogFile(String logFolderPath, Boolean create) : base(LogFileTypeEnum.CSVFormat, logFolderPath, create) {
        }

        protected override void InitializeFileInternal() {

        }

        public override String BuildFileHeader() {
            StringBuilder s = new StringBuilder();
            s.AppendLine(String.Format("Process Start Time: {0}", _initializeTime.ToString()));
            s.AppendLine(String.Format("Executing Process: {0}", _executingProcessName));
            s.AppendLine(String.Format("Executing Assembly Version: {0}", _executingAssemblyVersion));
            s.AppendLine(String.Format("Windows User Name: {0}", Environment.UserName));
            s.AppendLine();
            // These titles must stay in the same order as the six fields BuildEntry writes.
            s.AppendLine("No,Time,Type,Message,ProcessName,Additional Notes");

            return s.ToString();
        }

        protected override void FinalizeFileInternal() {
        }

        public override String BuildFileFooter() {
            StringBuilder s = new StringBuilder();
            s.AppendLine();
            s.AppendLine(String.Format("Process End Time: {0}", _finalizeTime.ToString()));
            // The difference in seconds is shown with two decimals, so 90.5 seconds prints as
            // 90.50.
            s.AppendLine(String.Format("Elapsed Time (in Seconds): {0}", (_finalizeTime - _initializeTime).TotalSeconds.ToString("N2")));
            s.AppendLine(String.Format("Total Entries: {0}", _totalEntries.ToString()));
            s.AppendLine(String.Format("Total Warnings: {0}", _warningEnrties.ToString()));
            s.AppendLine(String.Format("Total Errors: {0}", _errorEntries.ToString()));

            return s.ToString();
        }

        protected override String BuildEntry(Int32 lineNo, LogEntryTypeEnum type, String message, String processName, String additionalNotes) {
            StringBuilder s = new StringBuilder();

            s.Append(lineNo.ToString());
            // The time is taken when the line is built, in the current culture's default format.
            s.Append(String.Format(",{0}", DateTime.Now.ToString()));
            s.Append(String.Format(",{0}", type.ToString()));
            s.Append(String.Format(",{0}", CleanValue(message)));
            s.Append(String.Format(",{0}", CleanValue(processName)));
            s.Append(String.Format(",{0}", CleanValue(additionalNotes)));

            return s.ToString();
        }

        protected override String BuildSeparatorEntry(Int32 borderWidth) {

            //0,--------------------------------------------------------------------
            return String.Format("0,{0}", String.Empty.PadRight(150, '-'));
        }

        /// <summary>
        /// Commas become spaces and line breaks become " | ", so "a,b" followed by a newline and
        /// "c" becomes "a b | c".
        /// </summary>
        private String CleanValue(String value) {
            String newV = value.Replace(",", " ");
            newV = newV.Replace(Environment.NewLine, " | ");

            return newV;
        }

        protected override String GetFileExtension() {
            return "csv";
        }
    }
}
