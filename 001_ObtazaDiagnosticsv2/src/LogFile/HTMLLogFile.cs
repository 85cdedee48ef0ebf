/*
 * Produces an HTML log page. The header and footer come from resource templates whose bracketed
 * placeholders are swapped for a filter script, the encoded page title and two-column tables of
 * process details or totals. Each entry becomes a table row of six cells coloured by its entry
 * type, and a separator is a blue-bordered row spanning those six columns. Values from the log
 * pass through WebUtility.HtmlEncode so that their text cannot break the markup.
 */
using System;
using System.Net;
using System.Text;
using Obtaza.Diagnostics.v2.Properties;

namespace Obtaza.Diagnostics.v2.LogFile {
    using Resources = Obtaza.Diagnostics.v2.Properties.Resources;
    public class HTMLLogFile : LogFileBase {
        public HTMLLogFile() : this(String.Empty, false) {
        }
        public HTMLLogFile(String logFolderPath) : this(logFolderPath, false) {
        }

        public HTMLLogFile(String logFolderPath, Boolean create) : base(LogFileTypeEnum.HTMLFormat, logFolderPath, create) {
        }

        protected override void InitializeFileInternal() {

        }

        protected override void FinalizeFileInternal() {
        }

        public override String BuildFileHeader() {

            StringBuilder sb = new StringBuilder();
            sb.AppendLine(FormatHeaderTableLine("Process Start Time", _initializeTime.ToString()));
            sb.AppendLine(FormatHeaderTableLine("Executing Process", _executingProcessName));
            sb.AppendLine(FormatHeaderTableLine("Executing Assembly Version", _executingAssemblyVersion));
            sb.AppendLine(FormatHeaderTableLine("Windows User Name", Environment.UserName));

            // String.Replace swaps every occurrence of each placeholder in the template.
            String s = Resources.HTMLHeader;
            s = s.Replace("[$JAVASCRIPT$]", Resources.JSFilterTable);
            // The process name is encoded so that characters such as < or & in it cannot break the
            // title tag.
            s = s.Replace("[$PAGETITLE$]", WebUtility.HtmlEncode(_executingProcessName));
            s = s.Replace("[$HEADERTABLE$]", sb.ToString());

            return s;
        }

        private String FormatHeaderTableLine(String label, String value) {
            return FormatHeaderTableLine(label, value, "darkred");
        }

        private String FormatHeaderTableLine(String label, String value, String color) {

            // {2} receives a double quote and {3} the colour. For example, ("Total Errors", "3",
            // "red") gives <tr><td>Total Errors:</td><td
            // style="color:red;font-weight:bold;">3</td></tr>. Only the value is encoded, not the
            // label.
            String row = @"              <tr><td>{0}:</td><td style={2}color:{3};font-weight:bold;{2}>{1}</td></tr>";

            return String.Format(row, label, WebUtility.HtmlEncode(value), '\"', color);
        }

        public override String BuildFileFooter() {
            StringBuilder sb = new StringBuilder();
            sb.AppendLine(FormatHeaderTableLine("Process End Time", _finalizeTime.ToString()));
            sb.AppendLine(FormatHeaderTableLine("Elapsed Time (in Seconds)", (_finalizeTime - _initializeTime).TotalSeconds.ToString("N2")));
            sb.AppendLine(FormatHeaderTableLine("Total Entries", _totalEntries.ToString()));

            // Warning, error and unexpected-error totals appear only when they are above zero, and
            // the two error rows use red instead of the default darkred.
            if (_warningEnrties > 0) {
                sb.AppendLine(FormatHeaderTableLine("Total Warnings", _warningEnrties.ToString()));
            }

            if (_errorEntries > 0) {
                sb.AppendLine(FormatHeaderTableLine("Total Errors", _errorEntries.ToString(),"red"));
            }

            if (_unexpectedErrorEntries > 0) {
                sb.AppendLine(FormatHeaderTableLine("Total Unexpected Errors", _unexpectedErrorEntries.ToString(), "red"));
            }

            String s = Resources.HTMLFooter;
            s = s.Replace("[$FOOTERTABLE$]", sb.ToString());

            return s;
        }

        protected override String BuildEntry(Int32 lineNo, LogEntryTypeEnum type, String message, String processName, String additionalNotes) {
            StringBuilder s = new StringBuilder();

            // The row is opened by FormatTableEntryRow and closed below, with six cells in between
            // to match the separator's colspan of 6.
            s.AppendLine(FormatTableEntryRow(type));
            s.AppendLine(String.Format("                 <td>{0}</td>", lineNo.ToString()));
            // Only the 24-hour time of day is written, for example 14:05:09.
            s.AppendLine(String.Format("                 <td>{0}</td>", DateTime.Now.ToString("HH:mm:ss")));
            s.AppendLine(String.Format("                 <td>{0}</td>", type.ToString()));
            s.AppendLine(String.Format("                 <td>{0}</td>", CleanValue(message)));
            s.AppendLine(String.Format("                 <td>{0}</td>", CleanValue(processName)));
            s.AppendLine(String.Format("                 <td>{0}</td>", CleanValue(additionalNotes)));
            s.AppendLine("              </tr>");

            return s.ToString();
        }

        private String FormatTableEntryRow(LogEntryTypeEnum type) {

            switch (type) {
                case LogEntryTypeEnum.Comment:
                    return String.Format("              <tr style={0}color:green;{0}>", '\"');
                case LogEntryTypeEnum.Warning:
                    return String.Format("              <tr style={0}color:darkorange;{0}>", '\"');
                case LogEntryTypeEnum.Error:
                    return String.Format("              <tr style={0}color:red;{0}>", '\"');                
                case LogEntryTypeEnum.UnexpectedError:
                    return String.Format("              <tr style={0}color:red;font-weight:bold;{0}>", '\"'); 
                default:
                    // Entry types without a colour get a plain row.
                    return @"              <tr>";
            }
        }

        private String CleanValue(String value) {
            // The value is encoded before line breaks become <br />; done the other way round, the
            // inserted tag would itself be encoded and show as text.
            String newV = WebUtility.HtmlEncode(value).Replace(Environment.NewLine,"<br />");

            return newV;
        }

        protected override String GetFileExtension() {
            return "html";
        }



        protected override String BuildSeparatorEntry(Int32 borderWidth) {

            // A borderWidth of 2 gives <tr><td colspan="6" style="border-bottom:2px solid
            // blue;"></td></tr>.
            return String.Format("<tr><td colspan={0}6{0} style={0}border-bottom:{1}px solid blue;{0}></td></tr>", '\"', borderWidth.ToString());
        }
    }
}
