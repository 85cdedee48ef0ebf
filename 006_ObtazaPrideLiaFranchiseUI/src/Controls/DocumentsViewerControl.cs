/*
 * Shows a list of documents in the top half of a horizontal split and the lines of the current
 * document in the bottom half. After InitializeControl, each change of current row in the
 * documents grid reloads the lines grid through RefreshLines. RefreshControl loads the list and
 * then refreshes the lines itself, and ViewDocument opens the current document's lines in a
 * separate modal window.
 */
using System;
using System.Windows.Forms;
using Obtaza.PrideLia.Franchise.UI.Grids;
using Obtaza.PrideLia.UI.Controls;
using Obtaza.PrideLia.Resources;

namespace Obtaza.PrideLia.Franchise.UI.Controls
{
    /// <summary>
    /// The documents (invoices and credit notes) of a list above the lines of the current one.
    /// </summary>
    public class DocumentsViewerControl : UserControlBase
    {
        #region Fields
        private readonly FCInvoiceCreditGrid _documentsGrid = new FCInvoiceCreditGrid();
        private readonly FCInvoiceCreditLineGrid _documentLinesGrid = new FCInvoiceCreditLineGrid();
        #endregion

        #region Constructors
        public DocumentsViewerControl()
        {
            SplitContainer split = new SplitContainer();
            split.Dock = DockStyle.Fill;
            // Horizontal orientation stacks Panel1 above Panel2, so the documents sit over their
            // lines.
            split.Orientation = Orientation.Horizontal;
            _documentsGrid.Dock = DockStyle.Fill;
            _documentLinesGrid.Dock = DockStyle.Fill;
            split.Panel1.Controls.Add(_documentsGrid);
            split.Panel2.Controls.Add(_documentLinesGrid);
            Controls.Add(split);
        }
        #endregion

        #region Properties
        public FCInvoiceCreditGrid DocumentsGrid
        {
            get { return _documentsGrid; }
        }

        public FCInvoiceCreditLineGrid DocumentLinesGrid
        {
            get { return _documentLinesGrid; }
        }
        #endregion

        #region Public Methods
        public void InitializeControl(bool showSupplierInvoice, bool showSelectionColumn)
        {
            _documentsGrid.InitializeGrid(showSupplierInvoice, showSelectionColumn);
            _documentLinesGrid.InitializeGrid(showSelectionColumn);
            // From this point on, every change of current document row reloads the lines grid
            // through RefreshLines.
            _documentsGrid.CurrentRowChanged += delegate { RefreshLines(); };
        }

        public void RefreshControl(IDocumentCollection documents)
        {
            _documentsGrid.RefreshGrid(documents);
            // Refreshed explicitly so the lines match whichever document is current after the new
            // list loads, whether or not loading raised the row-changed event.
            RefreshLines();
        }

        /// <summary>Shows the lines of the current document in a window of their own.</summary>
        public void ViewDocument()
        {
            IDocument document = _documentsGrid.CurrentDocument;
            if (document == null)
                throw new Exception(ErrorMessages.Grid_NoItemSelected("Document"));

            // The using block disposes the form once the modal ShowDialog returns. The grid built
            // inside it is separate from the embedded lines grid, which stays as it was.
            using (Form form = new Form())
            {
                FCInvoiceCreditLineGrid grid = new FCInvoiceCreditLineGrid();
                grid.Dock = DockStyle.Fill;
                form.Text = string.Format("{0} {1} - {2}", document.DocumentType, document.DocumentNumber, document.ShopDescription);
                form.Size = new System.Drawing.Size(900, 500);
                form.StartPosition = FormStartPosition.CenterParent;
                form.Controls.Add(grid);
                grid.InitializeGrid(false);
                grid.RefreshGrid(document.DocumentLines);
                form.ShowDialog();
            }
        }

        public void ShowErrorColunns()
        {
            _documentsGrid.ShowErrorCoulmn();
            _documentLinesGrid.ShowErrorCoulmn();
        }
        #endregion

        #region Private Methods
        private void RefreshLines()
        {
            IDocument document = _documentsGrid.CurrentDocument;
            // A null current document, as with an empty list, clears the lines grid rather than
            // leaving the previous document's lines showing.
            if (document == null)
                _documentLinesGrid.ClearGrid();
            else
                _documentLinesGrid.RefreshGrid(document.DocumentLines);
        }
        #endregion
    }
}
