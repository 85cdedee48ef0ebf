namespace Obtaza.PrideLia.UI.Grids
{
    /// <summary>The read-only list of the warnings of an import, the twin of ImportErrorGrid.</summary>
    public class ImportWarningGrid : XGridBase
    {
        #region Public members...
        public void InitializeGrid()
        {
            IsReadOnly = true;

            InitializeGrid(new ProcessWarnings(), "Message");

            ShowColumn("LineNumber", 1, "Line No.", 90);
            ShowColumn("Message", 2, "Warning Message", 360);

            InitializeBaseContextMenu();
        }

        public void RefreshGrid(ProcessWarnings dataSource)
        {
            RefreshGrid(dataSource, "LineNumber");

            ResizeRows();
        }
        #endregion...
    }
}
