/*
 * Lists the log files of one folder in a grid on the left and shows the selected file in a
 * format-specific viewer on the right, with details of that file in the bottom panel.
 * InitializeForm must be called after the constructor: it picks the folder, builds the toolbar,
 * creates the viewer for the chosen type, wires the events and loads the grid. The folder path
 * lives in buttonEdit1.Text and is what refresh and clean-up read. Moving the splitter or
 * activating the form resizes the toolbar's left part to follow the grid's width.
 */
using System;
using System.Windows.Forms;
using Obtaza.Windows.Forms.v2;
using Obtaza.Diagnostics.v2.LogFile;
using Obtaza.Diagnostics.v2.Controls;
using Obtaza.Resources.v2;
using Obtaza.Windows.Forms.v2.Controls;

namespace Obtaza.Diagnostics.v2.Forms {
    public partial class LogViewerForm : FormBase {

        #region Private Fields

        private LogFileTypeEnum _type;

        // Log Viewer Controls 
        private Diagnostics.v2.Controls.HTMLogFileViewer _htmlViewer      = null;
     
        private ToolStripTextBox _folderCleanUpDaysToolTextBox;

        #endregion

        /// <summary>
        /// Only builds the designer layout; the toolbar, viewer and grid data appear once
        /// InitializeForm runs.
        /// </summary>
        public LogViewerForm() {
            InitializeComponent();
        }

        /// <summary>
        /// The viewer is created before the row-changed handler is attached and the grid is loaded,
        /// so RefreshLogViewerControl always finds _htmlViewer set when that handler runs.
        /// </summary>
        public void InitializeForm(LogFileTypeEnum type, string logFolderPath) {
            this.Text = "Envisage Log File Viewer";

            WindowState = FormWindowState.Maximized;

            // A null or empty path falls back to the default log folder.
            if (String.IsNullOrEmpty(logFolderPath)) {
                logFolderPath = LogFileServices.GetDefaultLogFolder();
            }

            _type = type;

            // The editor is read-only, so this text changes only through the browse dialog, and
            // RefreshScreen and the clean-up both take the folder from here.
            buttonEdit1.Text = logFolderPath;
            buttonEdit1.DialogDescription = "Select a folder containing Envisage log files";
            buttonEdit1.DialogFormClosed += new DialogFormClosedEventHandler(buttonEdit1_DialogFormClosed);

            InitializeToolBar();
            InitializeLogViewerControl();

            logFileGrid1.CurrentRowChanged += new EventHandler(logFileGrid1_CurrentRowChanged);
            logFileGrid1.InitializeGrid();
            RefreshScreen();

            this.splitContainer1.SplitterMoved += new SplitterEventHandler(splitContainer1_SplitterMoved);

            this.Activated += new EventHandler(LogViewerForm_Activated);
        }

        #region Private Methods

        private void LogViewerForm_Activated(object sender, EventArgs e) {
            ResizeToolBarLeftPart();
        }

        private void InitializeToolBar() {
            toolBarBase1.AddSeparator();
            toolBarBase1.AddRefreshButton(new EventHandler(RefreshScreen_Handler));
            toolBarBase1.AddSeparator();

            toolBarBase1.AddButton("Upload file to Envisage Servers", Icons.ArrowUp.ToBitmap(), new EventHandler(UploadFileToObtaza_Handler));

            toolBarBase1.AddSeparator(ToolStripItemAlignment.Right);

            toolBarBase1.AddButton(ToolStripItemAlignment.Right, ToolStripItemDisplayStyle.ImageAndText,
                                            "Run Log Folder Clean-Up", String.Empty, Icons.Error.ToBitmap(), new EventHandler(RunLogFolderCleanUp_Handler));

            // Right-aligned items are laid out from the right edge in the order they are added, so
            // the clean-up button sits rightmost, then this days box, then the label added after
            // it.
            _folderCleanUpDaysToolTextBox = toolBarBase1.AddTextBox(ToolStripItemAlignment.Right, 30);
            _folderCleanUpDaysToolTextBox.Text = "30";

            // Effectively an alternative tool bar label
            toolBarBase1.AddLabel(ToolStripItemAlignment.Right, "Delete files older than day(s):");
        }

        private void InitializeLogViewerControl() {

            switch (_type) {
                case LogFileTypeEnum.HTMLFormat:
                    // Only the HTML viewer is built here; it fills Panel2 of the split container.
                    _htmlViewer = new Diagnostics.v2.Controls.HTMLogFileViewer();
                    _htmlViewer.InitializeControl();
                    this.splitContainer1.Panel2.Controls.Add(_htmlViewer);
                    break;
                case LogFileTypeEnum.CSVFormat:
                    throw new NotImplementedException("CSVFormat Log Viewer Control not available!");
                case LogFileTypeEnum.XMLFormat:
                    throw new NotImplementedException("XMLFormat Log Viewer Control not available!");
                default:
				    throw new Exception("Invalid File Format!");
            }

        }

        /// <summary>
        /// Makes the folder label and the editor end at the splitter. With the designer's splitter
        /// distance of 254, the label becomes 248 wide and the editor 173, and since the editor
        /// starts at x = 75 it ends at 248 too.
        /// </summary>
        private void ResizeToolBarLeftPart() {

            try {
                int width = (this.splitContainer1.SplitterDistance - 6);

                logFolderPathToolLabel.Width = width;
                buttonEdit1.Width = width - 75;
            }
            catch (Exception) { }
        }

        private void splitContainer1_SplitterMoved(object sender, SplitterEventArgs e) {
            ResizeToolBarLeftPart();
        }

        /// <summary>
        /// When no row is current, the info panel gets an empty path and the viewer receives a null
        /// log file. The busy cursor is reset in the finally block even if the refresh fails.
        /// </summary>
        private void logFileGrid1_CurrentRowChanged(object sender, EventArgs e) {

            try {
                CursorBusy();
                if (logFileGrid1.CurrentLogFile != null) {
                    fileInfoPanel1.FilePath = logFileGrid1.CurrentLogFile.FullFileName;
                }
                else {
                    fileInfoPanel1.FilePath = String.Empty;
                }

                RefreshLogViewerControl(logFileGrid1.CurrentLogFile);
            }
            catch (Exception ex) {
                HandleError(ex);
            }
            finally {
                CursorDefault();
            }
        }

        private void UploadFileToObtaza_Handler(object sender, EventArgs e) {
            try {
                CursorBusy();
                throw new NotImplementedException();
            }
            catch (Exception ex) {
                HandleError(ex);
            }
            finally {
                CursorDefault();
            }

        }

        private void RunLogFolderCleanUp_Handler(object sender, EventArgs e) {
            try {
                CursorBusy();

                // Text that is not a whole number makes Convert.ToInt32 throw a FormatException,
                // which goes to HandleError before anything is deleted.
                Int32 daysToCleanUp = Convert.ToInt32(_folderCleanUpDaysToolTextBox.Text);
                String msg = "This process will delete all log files older than {1} days contained in this log folder{0}{0}Are you sure you wish to proceed?";
                // {0} is the line break and {1} the day count, so the default of 30 yields
                // "...older than 30 days contained in this log folder", a blank line, then the
                // question.
                msg = String.Format(msg, Environment.NewLine, daysToCleanUp.ToString());

                // Deletion and the grid reload happen only when the confirmation returns true.
                if (Obtaza.Windows.Forms.MyMessageBox.IsConfirmed(msg)) {
                    LogFileServices.CleanUpLogFolder(_type, buttonEdit1.Text, Convert.ToInt32(_folderCleanUpDaysToolTextBox.Text));
                    RefreshScreen();
                }
            }
            catch (Exception ex) {
                HandleError(ex);
            }
            finally {
                CursorDefault();
            }
        }

        private void RefreshScreen_Handler(object sender, EventArgs e) {
            try {
                CursorBusy();
                RefreshScreen();
            }
            catch (Exception ex) {
                HandleError(ex);
            }
            finally {
                CursorDefault();
            }

        }

        private void buttonEdit1_DialogFormClosed(object sender, BrowseButtonEditEventArgs e) {
            try {
                CursorBusy();

                // A cancelled dialog leaves the grid as it was.
                if (e.Result == DialogResult.OK) {
                    RefreshScreen();
                }

            }
            catch (Exception ex) {
                HandleError(ex);
            }
            finally {
                CursorDefault();
            }
        }

        /// <summary>
        /// Has no error handling of its own: the handlers wrap it, while a failure during
        /// InitializeForm reaches that method's caller.
        /// </summary>
        private void RefreshScreen() {
            logFileGrid1.RefreshGrid(_type, buttonEdit1.Text);
        }

        /// <summary>
        /// Sends the selected file, which may be null, to the viewer built for the current type.
        /// </summary>
        private void RefreshLogViewerControl(Diagnostics.v2.LogFile.LogFile logFile) {

            switch (_type) {
                case LogFileTypeEnum.HTMLFormat:
                    _htmlViewer.RefreshControl(logFile);
                    break;
                case LogFileTypeEnum.CSVFormat:
                    throw new NotImplementedException("CSVFormat Log Viewer Control not available!");
                case LogFileTypeEnum.XMLFormat:
                    throw new NotImplementedException("XMLFormat Log Viewer Control not available!");
                default:
                    throw new Exception("Invalid File Format!");
            }
        }

        #endregion
    }
}
