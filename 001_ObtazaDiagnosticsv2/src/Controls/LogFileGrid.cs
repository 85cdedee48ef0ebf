/*
 * Shows log files in a grid where each data row's source object is a LogFile. InitializeGrid binds
 * an empty LogFiles list, shows date and name columns, adds a count of names in a summary row and
 * sorts on the date field. RefreshGrid later reloads rows from LogFileServices for a given type
 * and folder. Double-clicking a row opens that file in an external application.
 */
using System;
using Obtaza.Windows.Forms.v2.Controls;
using Obtaza.Windows.Forms.XGrid;

namespace Obtaza.Diagnostics.v2.Controls
{
    internal class LogFileGrid : XGridBase
    {
        #region Public Properties
        public LogFile.LogFile CurrentLogFile
        {
            get 
            { 
                // Gives null whenever the current row is not a data row, so callers must check for
                // null before using the result.
                return (!IsCurrentRowDataRow()) ? null : (LogFile.LogFile)CurrentDataRow.SourceObject; 
            }
        }
        #endregion
        
        #region Supporting Methods
        public void InitializeGrid()
        {
            InitializeGrid(new LogFile.LogFiles(), LogFile.LogFile.FIELD_FileName);

            ShowColumn(
                LogFile.LogFile.FIELD_FileDateTime,
                0, "Date", 130).FormatSpecifier = "dd/MM/yy HH:mm:ss";             
            ShowColumn(
                LogFile.LogFile.FIELD_FileName,
                1, "Name", 150);     
            
            InitializeSummaryRow("N0");
            FormatSummaryCell(LogFile.LogFile.FIELD_FileName, "N0", Xceed.Grid.StatFunction.Count);

            // The false flag passed with the date field sets the sort direction for the grid's
            // initial order.
            SortedColumns.Add(LogFile.LogFile.FIELD_FileDateTime, false);

            SubscribeToCellDoubleClickEvent(new XGridControl.CellDoubleClickEventHandler(CellDoubleClick));
        }

        public void RefreshGrid(LogFileTypeEnum type, string logFolder)
        {
            RefreshGrid(LogFileServices.LoadLogFiles(type, logFolder), LogFile.LogFile.FIELD_FileDateTime, true);
        }  
        #endregion

        #region Private Methods
        private void CellDoubleClick(object sender, EventArgs e)
        {
            try
            {
                CursorBusy();
                
                // Double-clicks on rows with no LogFile behind them do nothing.
                if (this.CurrentLogFile == null)
                    return;

                Obtaza.CodeBase.MyApplication.StartExternalAppForFile(this.CurrentLogFile.FullFileName);
            }
            catch (Exception ex)
            {
                HandleError(ex);
            }
            finally
            {               
                // Runs in the finally block so the cursor is restored after an early return or a
                // handled error too.
                CursorDefault();
            }
        }
        #endregion
    }
}
