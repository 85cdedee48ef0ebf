/*
 * Gives the franchise UI its entry points and shared controls. Static ComponentManager methods
 * open the import dialog and the nominal mismapping dialog as modal forms. A lookup offers a fixed
 * list of query types. A set of XGridBase grids shows query transactions, supplier invoices, their
 * postings, invoices and credits with their lines, and nominal drill-down rows. Each grid is set
 * up once by InitializeGrid, which binds an empty typed collection or table and then adds columns
 * in display order; RefreshGrid later passes the real data, usually with its ID column name, to
 * the base grid. The Current... properties cast the selected row's SourceObject back to its
 * business object, and double-click and menu handlers use it to open detail forms, sending any
 * error to HandleError.
 */
using System;
using System.Windows.Forms;

//Obtaza Namespaces
using Obtaza.PrideLia;
using Obtaza.PrideLia.Resources;
using Obtaza.Windows.Forms;
using Obtaza.Windows.Forms.XGrid;

//Project Namespaces
using Obtaza.PrideLia.Franchise.BusinessObjects;
using Obtaza.PrideLia.Franchise.UI.Forms;

//Sage Namespaces
using Obtaza.PrideLia.SageLink;

//DevEx
using DevExpress.XtraEditors;
using Obtaza.PrideLia.Franchise.UI.LookUps;
using Obtaza.PrideLia.Franchise.SageLink;


namespace Obtaza.PrideLia.Franchise.UI
{
	/// <summary>
	/// Static launchers for modal dialogs; the class keeps no state of its own.
	/// </summary>
	public class ComponentManager
	{
        #region Invoice/Credit

        /// <summary>
        /// InitializeForm runs before ShowDialog so the form is prepared before it appears; the
        /// dialog result is not checked.
        /// </summary>
        public static void ImportFile()
        {
            ImportFileForm form = new ImportFileForm();
            form.InitializeForm();
            form.ShowDialog();
        }

       
        #endregion

        #region Nominal Mapping

        /// <summary>
        /// Returns true when the caller may go on: either InitializeForm reports that no manual
        /// mapping is needed and nothing is shown, or the user closed the dialog with OK. Any other
        /// close of a shown dialog returns false.
        /// </summary>
        public static bool ManageMissMapping()
        {
            NominalMissmappingForm form = new NominalMissmappingForm();

            //Initialise the form and see if MANUAL mapping is needed
            if (form.InitializeForm())
            {
                if (form.ShowDialog() == DialogResult.OK)
                {
                    // Pending mappings are refreshed only after OK; a cancelled dialog skips the
                    // reload.
                    TransactionManager.RefreshPeningMapping();
                    return true;
                }
                //missmapping form was not used/canceled
                return false;
            }
            //no manual mapping needed
            return true;
        }

        #endregion
    }
}

namespace Obtaza.PrideLia.Franchise.UI.LookUps
{
    #region LookUps

    /// <summary>
    /// Lookup over a fixed set of QueryTypeEnum values. DataBind must be called to fill the list,
    /// and SelectedQueryType reads and writes the choice through EditValue.
    /// </summary>
    public class QueryTypeLookUp
        : Obtaza.PrideLia.UI.LookUps.LookUpBase
    {
        /// <summary>
        /// The getter never throws for a missing or foreign value and returns Unknown instead.
        /// </summary>
        public QueryTypeEnum SelectedQueryType
        {
            get
            {
                if (this.EditValue == null)
                    return QueryTypeEnum.Unknown;

                // The exact-type check means a value of any other type, for example a string or a
                // boxed int, also reads as Unknown rather than being cast.
                if (this.EditValue.GetType() != typeof(QueryTypeEnum))
                    return QueryTypeEnum.Unknown;

                return (QueryTypeEnum)this.EditValue;
            }

            // Storing the enum itself keeps the getter's type check passing when the value is read
            // back.
            set
            {
                this.EditValue = value;
            }
        }

	    /// <summary>
	    /// Six query types are offered, in the listed order. Unknown is not among them, so the user
	    /// cannot pick it from the list.
	    /// </summary>
	    public void DataBind()
	    {
            // Typing in the editor searches the first column of the list.
            this.Properties.AutoSearchColumnIndex = 0;
            System.Collections.Generic.List<QueryTypeEnum> _queryTypes = new System.Collections.Generic.List<QueryTypeEnum>();
            _queryTypes.Add(QueryTypeEnum.Finance);
            _queryTypes.Add(QueryTypeEnum.Price);
            _queryTypes.Add(QueryTypeEnum.Product);
            _queryTypes.Add(QueryTypeEnum.Quantity);
            _queryTypes.Add(QueryTypeEnum.ShippingError);
            _queryTypes.Add(QueryTypeEnum.Other);

            base.DataBind(_queryTypes);
	    }

        protected override DevExpress.XtraEditors.Popup.PopupBaseForm CreatePopupForm()
        {
            return base.CreatePopupForm();
        }
    }

    #endregion
}

namespace Obtaza.PrideLia.Franchise.UI.Grids
{
    #region Grids

    /// <summary>
    /// Grid of query transactions. FCQueryTransactionLineGrid can show the Lines of the transaction
    /// selected here.
    /// </summary>
    public class FCQueryTransactionGrid
        : Obtaza.PrideLia.UI.Grids.XGridBase
    {
        /// <summary>
        /// Returns null with no selected row; otherwise the row's SourceObject is cast to the
        /// FCQueryTransaction type that the grid is bound to.
        /// </summary>
        public FCQueryTransaction CurrentQueryTransaction
        {
            get
            {
                if (this.CurrentDataRow == null)
                    return null;

                return (FCQueryTransaction)this.CurrentDataRow.SourceObject;
            }
        }

        public void InitializeGrid()
        {
            // Binding an empty FCQueryTransactions defines the row type. Each ShowColumn call then
            // uses the inherited _index counter and increments it, so columns appear in the order
            // written.
            this.InitializeGrid(new FCQueryTransactions(), "QueryNotes");

            // No group summary rows are shown, and no summary row is set up for this grid.
            this.GroupSummaryRow = false;
            this.ShowIconColumn("SupplierInvoiceIcon", _index++);
            this.ShowIconColumn("QueryIcon", _index++);
            this.ShowColumn("LoginName", _index++, "Created By", 90);
            this.ShowColumn("RecordTimeStamp", _index++, "Created On", 90);
            this.ShowColumn("ShopFullName", _index++, "Shop", 120);
            this.ShowColumn("DocumentType", _index++, "Doc. Type", 90);
            this.ShowColumn("DocumentNumber", _index++, "Doc. No.", 90);
            this.ShowColumn("QueryNotes", _index++, "Request Notes", 180);
            this.ShowColumn("ClosedNotes", _index++, "Closed Notes", 90);
            this.ShowColumn("ClosedBy", _index++, "Closed By", 90);
            this.ShowColumn("ClosedDate", _index++, "Closed On", 90);

            this.InitializeBaseContextMenu();
        }

        /// <summary>
        /// The base refresh is given QueryTransactionID as the ID column name.
        /// </summary>
        public void RefreshGrid(FCQueryTransactions dataSource)
        {   
            base.RefreshGrid(dataSource, "QueryTransactionID");
        }
    }

    public class FCQueryTransactionLineGrid
        : Obtaza.PrideLia.UI.Grids.XGridBase
    {
        /// <summary>
        /// Null without a selection, like the other Current... properties.
        /// </summary>
        public FCQueryTransactionLine CurrentQueryTransactionLine
        {
            get
            {
                if (this.CurrentDataRow == null)
                    return null;

                return (FCQueryTransactionLine)this.CurrentDataRow.SourceObject;
            }
        }

        public void InitializeGrid()
        {
            this.InitializeGrid(new FCQueryTransactionLines(), "QueryNotes");

            this.GroupSummaryRow = false;
            this.ShowColumn("LineNumber", _index++, "#", 30);
            this.ShowColumn("ProductFullDescription", _index++, "Product", 150);
            this.ShowColumn("LineQuantity", _index++, "Line Qty.", 70);
            this.ShowColumn("UnitPrice", _index++, "Unit Price", 70);
            this.ShowColumn("QueryType", _index++, "Request Type", 70);
            this.ShowColumn("QueryNotes", _index++, "Request Notes", 180);


            this.InitializeBaseContextMenu();
        }

        /// <summary>
        /// A null transaction binds an empty line collection, so a caller can pass
        /// CurrentQueryTransaction straight through when nothing is selected and the grid simply
        /// empties.
        /// </summary>
        public void RefreshGrid(FCQueryTransaction dataSource)
        {
            if (dataSource == null)
            {
                this.RefreshGrid(new FCQueryTransactionLines());
                return;
            }

            // Shows the transaction's own Lines collection.
            this.RefreshGrid(dataSource.Lines);
        }

        public void RefreshGrid(FCQueryTransactionLines dataSource)
        {   
            base.RefreshGrid(dataSource, "QueryTransactionLineID");
        }
    }

    /// <summary>
    /// Grid of supplier invoice postings in one of two modes. In posting mode (isPosting true) the
    /// posting date is editable. In review mode the grid adds who, when and URN columns and opens
    /// the invoice on double-click.
    /// </summary>
    public class FCSupplierInvoicePostingGrid
        : Obtaza.PrideLia.UI.Grids.XGridBase
    {
        public FCSupplierInvoicePosting CurrentPosting
        {
            get
            {
                if (this.CurrentDataRow == null)
                    return null;

                return (FCSupplierInvoicePosting)this.CurrentDataRow.SourceObject;
            }
        }

        public void InitializeGrid(bool isPosting)
        {
            // SupplierInvoiceNumber is passed as the base setup's second argument.
            this.InitializeGrid(new FCSupplierInvoicePostings(), "SupplierInvoiceNumber");

            this.ShowIconColumn("Icon", _index++);
            this.ShowColumn("SupplierInvoiceNumber", _index++, "Supp. Inv. No.", 120);
            this.ShowColumn("SupplierInvoiceDate", _index++, "Supp. Inv. Date", 120);
            // ShowColumn returns the column, so its ReadOnly flag is set inline: the posting date
            // can be edited only in posting mode.
            this.ShowColumn("DocumentDate", _index++, "Posting Date", 100).ReadOnly = !isPosting;

            // Both branches bind the same three amount fields and change only the captions
            // ("Posting" versus "Posted"). Review mode also adds the audit columns.
            if (isPosting)
            {
                this.ShowAmountColumn("PostedNetValue", _index++, "Posting Net", 90);
                this.ShowAmountColumn("PostedTaxValue", _index++, "Posting Tax", 90);
                this.ShowAmountColumn("PostedGrossValue", _index++, "Posting Gross", 90);
            }
            else
            {
                this.ShowAmountColumn("PostedNetValue", _index++, "Posted Net", 90);
                this.ShowAmountColumn("PostedTaxValue", _index++, "Posted Tax", 90);
                this.ShowAmountColumn("PostedGrossValue", _index++, "Posted Gross", 90);
                this.ShowColumn("PostedBy", _index++, "Posted by", 90);
                this.ShowColumn("PostedOn", _index++, "Posted On", 90);
                this.ShowColumn("PostedURN", _index++, "URN", 60);  
            }

            // Totals use the N2 format, for example 1234.5 shows as 1,234.50 in an English
            // culture. Only the three amount columns get summary cells.
            this.InitializeSummaryRow("N2");
            this.FormatSummaryCell("PostedNetValue");
            this.FormatSummaryCell("PostedTaxValue");
            this.FormatSummaryCell("PostedGrossValue");

            // The double-click handler is attached only in review mode; in posting mode no handler
            // is wired.
            if (!isPosting)
            {
                this.SubscribeToCellDoubleClickEvent(new XGridControl.CellDoubleClickEventHandler(CellDBClick));
            }

            this.InitializeBaseContextMenu();
            this.FormatColumnManagerRow();
        }

        /// <summary>
        /// Builds a new collection, fills it with its parameterless Load and shows the result. Use
        /// the overload to display a set the caller already holds.
        /// </summary>
        public void RefreshGrid()
        {
            FCSupplierInvoicePostings _collection = new FCSupplierInvoicePostings();
            _collection.Load();
            this.RefreshGrid(_collection);
        }

        public void RefreshGrid(FCSupplierInvoicePostings dataSource)
        {
            base.RefreshGrid(dataSource, "SupplierInvoicePostingID");  
        }

        /// <summary>
        /// Shows the busy cursor and opens the posting's invoice. Any exception goes to HandleError
        /// instead of leaving the event, and the finally block restores the cursor whether or not
        /// the call failed.
        /// </summary>
        void CellDBClick(object sender, EventArgs e)
        {
            try
            {
                CursorBusy();
                ViewDocument();
            }
            catch (Exception ex)
            {
                HandleError(ex);
            }
            finally
            {
                CursorDefault();
            }
        }

        /// <summary>
        /// Throws the grid's no-selection message when no row is selected; CellDBClick catches it.
        /// The form opened is the SupplierInvoice that the posting belongs to, not the posting
        /// itself.
        /// </summary>
        public void ViewDocument()
        {
            if (this.CurrentPosting == null)
                throw new Exception(ErrorMessages.Grid_NoItemSelected("Invoice"));

            SupplierInvoiceForm form = new SupplierInvoiceForm();
            form.InitializeForm(this.CurrentPosting.SupplierInvoice);

            form.ShowDialog();
        }

        /// <summary>
        /// Makes the PostingError column visible, then resizes columns and rows to take it into
        /// account.
        /// </summary>
        public void ShowErrorCoulmn()
        {
            this.Columns["PostingError"].Visible = true;
            this.ResizeColums();
            this.ResizeRows();
        }
    }

    /// <summary>
    /// Shows drill-down rows from a DataTable rather than a business collection. ClearGrid rebinds
    /// an empty table from DrillDownManager.
    /// </summary>
    public class DocumentDrillDownGrid
        : Obtaza.PrideLia.UI.Grids.XGridBase
    {
        public void InitializeGrid()
        {
            this.GroupSummaryRow = true;
            this.InitializeGrid(Obtaza.PrideLia.Franchise.DrillDown.DrillDownManager.GetEmptyDrillDownTable(), "SageNominalDescr");

            // Positions here are fixed numbers 0 to 8 rather than the _index counter. The Posted
            // column gets a custom viewer bound to its Posted property, so each cell shows an icon
            // instead of the text value.
            this.ShowColumn("Posted", 0, "", 25).CellViewerManager = new Xceed.Grid.Viewers.CellViewerManager(new DocumentDrillDownPostedViewer(), "Posted");
            this.ShowColumn("SageNominalCode", 1, "Nominal Code", 120);
            this.ShowColumn("SageNominalDescr", 2, "Nominal Description", 120);
            this.ShowColumn("SageDepartment", 3, "Dep.", 60);
            this.ShowColumn("SageTaxCode", 4, "Tax Code", 70);
            this.ShowAmountColumn("LineNetValue", 5, "Net Value", 90);
            this.ShowAmountColumn("TaxRate", 6, "Tax Rate", 70);
            this.ShowAmountColumn("LineTaxValue", 7, "Tax Value", 90);
            this.ShowAmountColumn("LineGrossValue", 8, "Gross Value", 90);

            this.InitializeSummaryRow("N2");
            this.FormatSummaryCell("LineNetValue");
            this.FormatSummaryCell("LineTaxValue");
            this.FormatSummaryCell("LineGrossValue");

            this.InitializeBaseContextMenu();
        }

        /// <summary>
        /// Unlike the collection-based grids, no ID column name is passed.
        /// </summary>
        public void RefreshGrid(System.Data.DataTable dataSource)
        {
            base.RefreshGrid(dataSource);
        }

        public void ClearGrid()
        {
            // Uses the same DrillDownManager method as InitializeGrid, so clearing rebinds an
            // empty table from the same source.
            this.RefreshGrid(Obtaza.PrideLia.Franchise.DrillDown.DrillDownManager.GetEmptyDrillDownTable());
        }
    }

    /// <summary>
    /// Cell viewer for the Posted column: a padded picture box that shows the Sage icon when Posted
    /// is "true" and a blank icon otherwise.
    /// </summary>
    public class DocumentDrillDownPostedViewer
        : System.Windows.Forms.Panel
    {
        System.Windows.Forms.PictureBox _pictureBox;

        string _posted;
        /// <summary>
        /// The comparison lowercases the text first, so "True" and "TRUE" both show the Sage icon.
        /// Any other text, such as "False" or "0", shows the blank icon.
        /// </summary>
        public string Posted
        {
            get { return _posted; }
            set 
            { 
                _posted = value;

                if (_posted.ToLower() == "true")
                    _pictureBox.Image = Resources.Icons.Sage.ToBitmap();
                else
                    _pictureBox.Image = Resources.Icons.BlankIcon.ToBitmap();
            }
        }

        /// <summary>
        /// Starts with the blank icon, so a cell shows no image until Posted is assigned. The
        /// 3-pixel padding keeps the image off the cell edges, and Fill with Zoom scales it to the
        /// remaining area while keeping its aspect ratio.
        /// </summary>
        public DocumentDrillDownPostedViewer()
            : base()
        {
            this.Padding = new System.Windows.Forms.Padding(3);

            _pictureBox = new System.Windows.Forms.PictureBox();
            _pictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom;
            _pictureBox.Dock = System.Windows.Forms.DockStyle.Fill;
            _pictureBox.Image = Resources.Icons.BlankIcon.ToBitmap();

            this.Controls.Add(_pictureBox);
        }
    }

    /// <summary>
    /// Grid of pending invoices and credits exposed as IDocument. It has optional tick-box
    /// selection, read back by GetCheckedDocuments, and draws credits in bold red after each
    /// refresh.
    /// </summary>
    public class FCInvoiceCreditGrid
        : Obtaza.PrideLia.UI.Grids.XGridBase
    {
        /// <summary>
        /// The cast is to the IDocument interface, so any document type in the bound collection can
        /// be returned.
        /// </summary>
        public IDocument CurrentDocument
        {
            get
            {
                if (this.CurrentDataRow == null)
                    return null;

                return (IDocument)this.CurrentDataRow.SourceObject;
            }
        }

       
        /// <summary>
        /// showSupplierInvoice adds the supplier invoice number column and groups rows by it.
        /// showSelectionColumn adds an editable tick box on SpareBit1 in the first position.
        /// </summary>
        public void InitializeGrid(bool showSupplierInvoice, bool showSelectionColumn)
        {
            this.InitializeGrid(new FCPendInvoiceCredits(), "DocumentNumber");
            this.GroupSummaryRow = true;

            // Positions come from this local counter starting at 0. With both flags false, Icon is
            // column 0, QueryIcon 1 and ShopDescription 2. With both true, the tick box takes 0,
            // Icon 1, QueryIcon 2, SupplierInvoiceNumber 3 and ShopDescription 4.
            int _index=0;

            if (showSelectionColumn)
            {
                // ReadOnly is cleared so the box can be ticked. GetCheckedDocuments later reads
                // SpareBit1 from each row's document.
                this.ShowColumn("SpareBit1", _index++, "", 30).ReadOnly = false;
                this.SubscribeForEasyCheckBoxColum("SpareBit1");
            }

            this.ShowIconColumn("Icon", _index++);
            this.ShowIconColumn("QueryIcon", _index++);

            //Supplier Invoice
            if (showSupplierInvoice)
            {
                this.ShowColumn("SupplierInvoiceNumber", _index++, "Supp. Inv. No.", 120);
            }

            this.ShowColumn("ShopDescription", _index++, "Restaurant", 180);

            this.ShowColumn("DocumentNumber", _index++, "Doc. No.", 90);
            this.ShowColumn("DocumentDate", _index++, "Doc. Date", 90);
            this.ShowAmountColumn("TotalNetValue", _index++, "Total Net", 90);
            this.ShowAmountColumn("TotalTaxValue", _index++, "Total Tax", 90);
            this.ShowAmountColumn("TotalGrossValue", _index++, "Total Gross", 90);
            // ErrorMessage starts hidden; ShowErrorCoulmn makes it visible.
            this.ShowColumn("ErrorMessage", _index++, "Error Message", 180).Visible = false;

            this.InitializeSummaryRow("N2");
            this.FormatSummaryCell("TotalNetValue");
            this.FormatSummaryCell("TotalTaxValue");
            this.FormatSummaryCell("TotalGrossValue");

            if (showSupplierInvoice)
            {
                // Rows are grouped by supplier invoice only when that column is shown.
                this.GroupBy("SupplierInvoiceNumber", false);
            }

            // Sort keys in priority order: DocumentDate, then DocumentTypeID, then DocumentNumber.
            // The date is added with false and the other two with true, so the date sorts in the
            // opposite direction to type and number.
            this.SortedColumns.Add("DocumentDate", false);
            this.SortedColumns.Add("DocumentTypeID", true);
            this.SortedColumns.Add("DocumentNumber", true);

            this.InitializeBaseContextMenu();
        }

        /// <summary>
        /// HighlightCredits is called after every refresh so the rows just bound get the credit
        /// styling.
        /// </summary>
        public void RefreshGrid(IDocumentCollection dataSource)
        {
            this.RefreshGrid(dataSource, "InvoiceCreditID");
            this.HighlightCredits();
        }

        /// <summary>
        /// Makes the hidden ErrorMessage column visible, then resizes columns and rows to take it
        /// into account.
        /// </summary>
        public void ShowErrorCoulmn()
        {
            this.Columns["ErrorMessage"].Visible = true;
            this.ResizeColums();
            this.ResizeRows();
        }


        /// <summary>
        /// Walks every data row and styles only credits. Other rows are left as they are, and no
        /// row's styling is reset here.
        /// </summary>
        private void HighlightCredits()
        {
            foreach (Xceed.Grid.DataRow _row in this.DataRows)
            {
                IDocument document = (IDocument)_row.SourceObject;

                //highlight credits
                if (document.DocumentType == DocumentTypeEnum.Credit)
                {
                    _row.ForeColor = System.Drawing.Color.Red;
                    // The new font is built from the row's current font with its style replaced by
                    // Bold.
                    _row.Font = new System.Drawing.Font(_row.Font, System.Drawing.FontStyle.Bold);
                }
            }
        }

        /// <summary>
        /// Returns the documents whose SpareBit1 is set, in the order DataRows yields them. The
        /// list is empty when nothing is ticked or the grid has no rows.
        /// </summary>
        public System.Collections.Generic.List<IDocument> GetCheckedDocuments()
        {
            System.Collections.Generic.List<IDocument> _documents = new System.Collections.Generic.List<IDocument>();

            foreach (Xceed.Grid.DataRow _row in this.DataRows)
            {
                IDocument document = (IDocument)_row.SourceObject;
                if (document.SpareBit1) _documents.Add(document);
            }
            return _documents;
        }
    }
        
    /// <summary>
    /// Grid of pending invoice and credit lines with two setups. InitializeGrid gives full line
    /// detail with optional tick boxes. InitializeGridNominalEdit gives a nominal-focused layout
    /// with multi-row selection.
    /// </summary>
    public class FCInvoiceCreditLineGrid
        : Obtaza.PrideLia.UI.Grids.XGridBase
    {
        public void InitializeGrid(bool showSelectionColumn)
        {
            this.InitializeGrid(new FCPendInvoiceCreditLines(), "ProductDescription");

            // Same editable SpareBit1 tick-box column as FCInvoiceCreditGrid, placed first when
            // requested.
            if (showSelectionColumn)
            {
                this.ShowColumn("SpareBit1", _index++, "", 30).ReadOnly = false;
                this.SubscribeForEasyCheckBoxColum("SpareBit1");
            } 

            this.ShowIconColumn("Icon", _index++);
            this.ShowIconColumn("QueryIcon", _index++);
            this.ShowColumn("LineNumber", _index++, "#", 30);
            this.ShowColumn("ProductCode", _index++, "Product", 90);
            this.ShowColumn("ProductCategoryCode", _index++, "Category", 150);
            this.ShowColumn("ProductDescription", _index++, "Description", 120);
            this.ShowAmountColumn("UnitPrice", _index++, "Price", 70);
            this.ShowAmountColumn("LineQuantity", _index++, "Qty", 50, 0);
            this.ShowAmountColumn("LineNetValue", _index++, "Net Value", 90);
            this.ShowAmountColumn("TaxRate", _index++, "Tax Rate", 90);
            this.ShowAmountColumn("LineTaxValue", _index++, "Tax Value", 90);
            this.ShowAmountColumn("LineGrossValue", _index++, "Gross Value", 90); 
            this.ShowColumn("SageNominalCode", _index++, "Nominal", 70);
            this.ShowColumn("SageNominalDescr", _index++, "Description", 120);
            this.ShowColumn("ErrorMessage", _index++, "Error Message", 180).Visible = false;

            this.InitializeSummaryRow("N2");
            this.FormatSummaryCell("LineNetValue");
            this.FormatSummaryCell("LineTaxValue");
            this.FormatSummaryCell("LineGrossValue");

            this.InitializeBaseContextMenu();
        }

        /// <summary>
        /// With changes true, each line shows its old SageNominalCode beside NewNominalCode and
        /// NewNominalDescr. With false, the grid lists product, tax rate, category and current
        /// nominal. Only LineNetValue is totalled in either layout.
        /// </summary>
        public void InitializeGridNominalEdit(bool changes)
        {
            this.InitializeGrid(new FCPendInvoiceCreditLines(), "ProductDescription");

            if (changes)
            {
                this.ShowColumn("InvoiceCreditNumber", _index++, "Doc. No.", 90);
                this.ShowColumn("ProductDescription", _index++, "Description", 120);
                this.ShowColumn("SageNominalCode", _index++, "Old Nominal", 70);
                this.ShowColumn("NewNominalCode", _index++, "New Nominal", 70);
                this.ShowColumn("NewNominalDescr", _index++, "New Description", 120);                
                this.ShowAmountColumn("LineNetValue", _index++, "Net Value", 90);
            }
            else
            {
                this.ShowColumn("LineNumber", _index++, "#", 30);
                this.ShowColumn("InvoiceCreditNumber", _index++, "Doc. No.", 90);
                this.ShowColumn("ProductCode", _index++, "Product", 90);
                this.ShowColumn("ProductDescription", _index++, "Description", 120);
                this.ShowAmountColumn("LineNetValue", _index++, "Net Value", 90);
                this.ShowAmountColumn("TaxRate", _index++, "Tax Rate", 90);
                this.ShowColumn("ProductCategoryCode", _index++, "Product Category", 120);  
                this.ShowColumn("SageNominalCode", _index++, "Nominal", 70);
                this.ShowColumn("SageNominalDescr", _index++, "Description", 120);
            }

            this.InitializeSummaryRow("N2");
            this.FormatSummaryCell("LineNetValue");

            // MultiExtended lets the user select several lines at once with Shift and Ctrl.
            this.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended;
            // Shows the group-by area above the rows, so the user can group lines by dragging
            // columns there.
            this.GroupByRowVisible = true;
            this.InitializeBaseContextMenu();

            this.FormatColumnManagerRow();
        }

        /// <summary>
        /// Passes whether ErrorMessage is currently visible as a third argument to the base
        /// refresh, so the result depends on whether ShowErrorCoulmn has run.
        /// </summary>
        public void RefreshGrid(IDocumentLineCollection dataSource)
        {
            base.RefreshGrid(dataSource, "InvoiceCreditLineID", this.Columns["ErrorMessage"].Visible);
        }

        /// <summary>
        /// Clears the grid by sending an empty FCPendInvoiceCreditLines through the same refresh
        /// path.
        /// </summary>
        public void ClearGrid()
        {
            this.RefreshGrid(new FCPendInvoiceCreditLines());
        }

        public void ShowErrorCoulmn()
        {
            this.Columns["ErrorMessage"].Visible = true;
            this.ResizeColums();
            this.ResizeRows();
        }
    }

    /// <summary>
    /// Grid of imported supplier invoices. Its context menu opens postings, an extended drill-down
    /// and customer service request details; the request item appears only for invoices that have
    /// query info.
    /// </summary>
    public class FCSupplierInvoiceGrid
        : Obtaza.PrideLia.UI.Grids.XGridBase
    {
        #region Variables

        /// <summary>
        /// Kept as a field so the Opening handler can show or hide the item and swap its icon each
        /// time the menu opens.
        /// </summary>
        System.Windows.Forms.ToolStripMenuItem _mnuViewQueryDetails;

        #endregion

        #region Public Methods

        public FCSupplierInvoice CurrentDocument
        {
            get
            {
                if (this.CurrentDataRow == null)
                    return null;

                return (FCSupplierInvoice)this.CurrentDataRow.SourceObject;
            }
        }

        /// <summary>
        /// showPostedDetailsColumn shows pending and posted amounts, in red and blue, in place of
        /// the columns for who imported the invoice and when.
        /// </summary>
        public void InitializeGrid(bool showPostedDetailsColumn)
        {
            this.InitializeGrid(new FCSupplierInvoices(), "FileName");

            this.ShowIconColumn("Icon", _index++);
            this.ShowIconColumn("QueryIcon", _index++);
            // Centres the request icon inside its column.
            this.Columns["QueryIcon"].HorizontalAlignment = Xceed.Grid.HorizontalAlignment.Center;

            this.ShowColumn("DocumentNumber", _index++, "Doc. No.", 90);
            this.ShowColumn("DocumentDate", _index++, "Doc. Date", 90);            
            this.ShowAmountColumn("TotalNetValue", _index++, "Total Net", 90);
            this.ShowAmountColumn("TotalTaxValue", _index++, "Total Tax", 90);
            this.ShowAmountColumn("TotalGrossValue", _index++, "Total Gross", 90);
            
            if (showPostedDetailsColumn)
            {
                this.ShowAmountColumn("PendingAmount", _index++, "Pending Amount", 90).ForeColor = System.Drawing.Color.Red;
                this.ShowAmountColumn("PostedAmount", _index++, "Posted Amount", 90).ForeColor = System.Drawing.Color.Blue;
            }
            else
            { 
                this.ShowColumn("LoginName", _index++, "Imported by", 90);
                this.ShowColumn("RecordTimeStamp", _index++, "Imported On", 90);
            }

            this.ShowColumn("FileName", _index++, "File Name", 120);
            this.ShowColumn("ErrorMessage", _index++, "Error message", 250).Visible = false;

            this.InitializeSummaryRow("N2");
            this.FormatSummaryCell("TotalNetValue");
            this.FormatSummaryCell("TotalTaxValue");
            this.FormatSummaryCell("TotalGrossValue");
            this.FormatSummaryCell("PendingAmount");
            this.FormatSummaryCell("PostedAmount");

            //Double click event
            this.SubscribeToCellDoubleClickEvent(new XGridControl.CellDoubleClickEventHandler(CellDBClick));
            // Custom items are appended after the base menu entries, with separators setting
            // postings apart from the drill-down and request items.
            this.InitializeBaseContextMenu();
            this.AddContextMenuSeparator();
            this.AddContextMenuItem("View Postings", new EventHandler(ViewPostings)).Image = Resources.Icons.Sage_ViewPosted.ToBitmap();
            this.AddContextMenuSeparator();
            this.AddContextMenuItem("View Extended Drill-Down", new EventHandler(ViewExtendedDrillDown)).Image = Resources.Icons.DrillDown.ToBitmap();
            // The returned item is stored so its visibility and image can be changed later.
            this._mnuViewQueryDetails = this.AddContextMenuItem("View Customer Service Request Details", new EventHandler(_mnuViewQueryDetails_Click));
            this._mnuViewQueryDetails.Image = Resources.Icons.QueryLogged.ToBitmap();

            // Hooked up after the menu items exist, because the handler changes
            // _mnuViewQueryDetails.
            this.ContextMenuStrip.Opening += new System.ComponentModel.CancelEventHandler(ContextMenuStrip_Opening);

            this.FormatColumnManagerRow();
        }

        /// <summary>
        /// Builds a new FCSupplierInvoices, fills it with its parameterless Load and displays it.
        /// </summary>
        public void RefreshGrid()
        {
            FCSupplierInvoices _suppliers = new FCSupplierInvoices();
            _suppliers.Load();
            this.RefreshGrid(_suppliers);
        }
        public void RefreshGrid(FCSupplierInvoices dataSource)
        {
            base.RefreshGrid(dataSource, "SupplierInvoiceID");            
        }

        /// <summary>
        /// Same busy-cursor and HandleError pattern as the other handlers; it opens the selected
        /// invoice.
        /// </summary>
        void CellDBClick(object sender, EventArgs e)
        {
            try
            {
                CursorBusy();
                ViewDocument();
            }
            catch (Exception ex)
            {
                HandleError(ex);
            }
            finally
            {
                CursorDefault();
            }
        }

        /// <summary>
        /// Menu handler that wraps the parameterless ViewPostings, which holds the selection check
        /// and opens the dialog.
        /// </summary>
        void ViewPostings(object sender, EventArgs e)
        {
            try
            {
                CursorBusy();
                this.ViewPostings();
            }
            catch (Exception ex)
            {
                HandleError(ex);
            }
            finally
            {
                CursorDefault();
            }
        }

        /// <summary>
        /// Opens the drill-down enquiry form modally for the current invoice, sending any error to
        /// HandleError.
        /// </summary>
        void ViewExtendedDrillDown(object sender, EventArgs e)
        {
            try
            {
                CursorBusy();
                DrillDownEnquiryForm form = new DrillDownEnquiryForm();
                form.InitializeForm(CurrentDocument);
                form.ShowDialog();
            }
            catch (Exception ex)
            {
                HandleError(ex);
            }
            finally
            {
                CursorDefault();
            }
        }

        /// <summary>
        /// Throws the grid's no-selection message when nothing is selected; the handlers catch it
        /// and show it through HandleError.
        /// </summary>
        public void ViewDocument()
        {
            if (this.CurrentDocument == null)
                throw new Exception(ErrorMessages.Grid_NoItemSelected("Invoice"));

            SupplierInvoiceForm form = new SupplierInvoiceForm();
            form.InitializeForm(this.CurrentDocument);

            form.ShowDialog();
        }

        /// <summary>
        /// Lists the postings of the selected invoice in a modal form, with the same no-selection
        /// rule as ViewDocument.
        /// </summary>
        public void ViewPostings()
        {
            if (this.CurrentDocument == null)
                throw new Exception(ErrorMessages.Grid_NoItemSelected("Invoice"));

            SupplierInvoicePostingListForm form = new SupplierInvoicePostingListForm();
            form.InitializeForm(this.CurrentDocument);

            form.ShowDialog();
        }

        private void _mnuViewQueryDetails_Click(object sender, EventArgs e)
        {
            try
            {
                CursorBusy();

                if (this.CurrentDocument == null)
                    throw new Exception(ErrorMessages.Grid_NoItemSelected("Invoice"));

                QueryTransactionListForm form = new QueryTransactionListForm();
                form.InitializeForm(this.CurrentDocument);
                form.ShowDialog();

                // Runs on the same invoice once the modal form has closed. The HasQueryInfo and
                // QueryIcon values read by the next menu opening therefore come after this
                // refresh.
                this.CurrentDocument.RefreshQueryInfo();
            }
            catch (Exception ex)
            {
                HandleError(ex);
            }
            finally
            {
                CursorDefault();
            }
        }

        /// <summary>
        /// Runs each time the menu opens. With no selection the request item is hidden. Otherwise
        /// it is visible only when the invoice HasQueryInfo, and its image becomes the invoice's
        /// own QueryIcon, replacing the one set in InitializeGrid. The menu opening itself is never
        /// cancelled here.
        /// </summary>
        private void ContextMenuStrip_Opening(object sender, System.ComponentModel.CancelEventArgs e)
        {
            try
            {
                CursorBusy();

                if (this.CurrentDocument == null)
                {
                    this._mnuViewQueryDetails.Visible = false;
                }
                else
                {
                    this._mnuViewQueryDetails.Visible = this.CurrentDocument.HasQueryInfo;
                    this._mnuViewQueryDetails.Image = this.CurrentDocument.QueryIcon;
                }
            }
            catch (Exception ex)
            {
                HandleError(ex);
            }
            finally
            {
                CursorDefault();
            }
        }

        /// <summary>
        /// Makes the hidden ErrorMessage column visible, then resizes columns and rows to take it
        /// into account.
        /// </summary>
        public void ShowErrorCoulmn()
        {
            this.Columns["ErrorMessage"].Visible = true;
            this.ResizeColums();
            this.ResizeRows();
        }
        #endregion
    }
    #endregion
}
