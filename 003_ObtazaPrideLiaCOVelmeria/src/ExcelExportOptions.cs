/*
 * Holds the settings for writing reports to spreadsheet files. A new instance starts with the
 * selected report only, sheets named by report, opening the file afterwards, landscape pages and a
 * base name of Reports. ReportFolder has no default and stays null until it is set; ReportViewForm
 * sets it to the temp folder before every export.
 */
namespace Obtaza.PrideLia.COVelmeria
{
    #region ExcelExportOptions

    /// <summary>
    /// How ReportBookControl writes its reports to SpreadsheetML files.
    /// </summary>
    public class ExcelExportOptions
    {
        #region Enums

        public enum ExportReportsEnum
        {
            /// <summary>
            /// This is the default: only the report in the selected tab is written.
            /// </summary>
            SelectedOnly,
            /// <summary>
            /// ReportViewForm picks this only when there is more than one tab and the user confirms
            /// a single file.
            /// </summary>
            AllAsSingleFile,
            AllAsMultipleFiles
        }

        public enum ExcelSheetNameEnum
        {
            Report,
            Shop
        }

        public enum AfterExportActionEnum
        {
            ShowMessage,
            OpenFile,
            OpenFileContainingFolder
        }

        /// <summary>
        /// Names as the spreadsheet's x:Orientation attribute takes them.
        /// </summary>
        public enum PrintPageOrientationEnum
        {
            Portrait,
            Landscape
        }

        #endregion

        #region Private Members

        private string _fileBaseName = "Reports";
        private string _reportFolder;
        private ExportReportsEnum _exportReports = ExportReportsEnum.SelectedOnly;
        private ExcelSheetNameEnum _excelSheetName = ExcelSheetNameEnum.Report;
        /// <summary>
        /// By default the written file is opened once the export finishes.
        /// </summary>
        private AfterExportActionEnum _afterExportAction = AfterExportActionEnum.OpenFile;
        /// <summary>
        /// Landscape is the default page orientation; PrintPageOrientation changes it.
        /// </summary>
        private PrintPageOrientationEnum _printPageOrientation = PrintPageOrientationEnum.Landscape;

        #endregion

        #region Public Properties

        /// <summary>
        /// File name, after the time stamp, of a file that holds more than one report.
        /// </summary>
        public string FileBaseName
        {
            get { return _fileBaseName; }
            set { _fileBaseName = value; }
        }

        public string ReportFolder
        {
            get { return _reportFolder; }
            set { _reportFolder = value; }
        }

        public ExportReportsEnum ExportReports
        {
            get { return _exportReports; }
            set { _exportReports = value; }
        }

        public ExcelSheetNameEnum ExcelSheetName
        {
            get { return _excelSheetName; }
            set { _excelSheetName = value; }
        }

        public AfterExportActionEnum AfterExportAction
        {
            get { return _afterExportAction; }
            set { _afterExportAction = value; }
        }

        public PrintPageOrientationEnum PrintPageOrientation
        {
            get { return _printPageOrientation; }
            set { _printPageOrientation = value; }
        }

        #endregion
    }

    #endregion
}
