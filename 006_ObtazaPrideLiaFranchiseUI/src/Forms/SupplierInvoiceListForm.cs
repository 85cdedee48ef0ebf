/*
 * Shows supplier invoices in a top grid and, in three tabs below it, drill-down grids for
 * whichever invoice is current. The constructor only builds the controls, so InitializeForm must
 * be called next; its flag chooses pending-only mode (pending invoices, with a Delete button) or
 * full mode (default date range, an enquiry button and, unless read-only, a Manage Nominal
 * button). The filter control's refresh reloads the top grid the same way, guided by _pendingOnly.
 * A row change refills the drill-down grids and sets the nominal button's state. Every event
 * handler here shows a busy cursor, sends any exception to HandleError and restores the cursor in
 * finally.
 */
using System;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using Obtaza.Windows.Forms;
using Obtaza.Windows.Forms.XGrid;
using Obtaza.PrideLia.Resources;
using Obtaza.PrideLia.PersistentObjects;
using Obtaza.PrideLia.BusinessObjects;
using Obtaza.PrideLia.Franchise.PersistentObjects;
using Obtaza.PrideLia.Franchise.BusinessObjects;
using Obtaza.PrideLia.Franchise.UI.Grids;
using Obtaza.PrideLia.Franchise.UI.Controls;

namespace Obtaza.PrideLia.Franchise.UI.Forms
{
	public class SupplierInvoiceListForm : Obtaza.PrideLia.UI.Forms.ContentFormBase
	{
		#region Private Fields
		private FCSupplierInvoiceGrid fcSupplierInvoiceGrid1;
		/// <summary>
		/// Set to true only by InitializeForm in pending mode; the refresh handler reads it to
		/// choose LoadPending over Load, so both loads stay consistent.
		/// </summary>
		private bool _pendingOnly = false;
        /// <summary>
        /// Created only in full mode outside read-only mode and otherwise left null, which is why
        /// the row-change handler checks it for null before use.
        /// </summary>
        private ToolStripButton _manageNominalToolBarButton;
		private System.ComponentModel.IContainer components;
		#endregion
		private Xceed.Grid.DataRow dataRowTemplate1;
		private Xceed.Grid.GroupByRow groupByRow1;
		private Xceed.Grid.ColumnManagerRow columnManagerRow1;
		private DocumentDrillDownGrid documentDrillDownGrid1;
		private Xceed.Grid.DataRow dataRowTemplate2;
		private Xceed.Grid.GroupByRow groupByRow2;
		private Xceed.Grid.ColumnManagerRow columnManagerRow2;
		private System.Windows.Forms.SplitContainer splitContainer1;
        private DevExpress.XtraTab.XtraTabControl xtraTabControl1;
        private DevExpress.XtraTab.XtraTabPage drillDownSummaryPage;
        private DevExpress.XtraTab.XtraTabPage debitDrillDownSummaryPage;
        private Obtaza.PrideLia.Franchise.UI.Grids.DocumentDrillDownGrid debitDocumentDrillDownGrid;
        private Xceed.Grid.DataRow dataRow1;
        private Xceed.Grid.GroupByRow groupByRow3;
        private Xceed.Grid.ColumnManagerRow columnManagerRow3;
        private DevExpress.XtraTab.XtraTabPage creditDrillDownSummaryPage;
        private Obtaza.PrideLia.Franchise.UI.Grids.DocumentDrillDownGrid creditDocumentDrillDownGrid;
        private Xceed.Grid.DataRow dataRow2;
        private Xceed.Grid.GroupByRow groupByRow4;
        private Xceed.Grid.ColumnManagerRow columnManagerRow4;
        private TransactionFilterControl transactionFilterControl1;

		#region Constructors
		public SupplierInvoiceListForm()
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
		}
		#endregion

		#region Public Methods
		/// <summary>
		/// Call once after construction and before showing the form. Toolbar buttons, the filter
		/// control and the first load are all set up here, and the row-change handler is wired
		/// last.
		/// </summary>
		public void InitializeForm(bool showDeleteButton)
		{
			base.InitializeForm("Supplier Invoice List");
			this.Size = Obtaza.PrideLia.UI.ComponentManager.GetScreenSize(Obtaza.PrideLia.UI.ComponentManager.ScreenSizeEnum.Normal);

			// Add Actions and Export Button.
			base.toolBar.AddGridExtensionButton(this.fcSupplierInvoiceGrid1, 
				(Obtaza.PrideLia.Franchise.ComponentManager.ParameterInfo as PersistentFCParameter).ExportPath, 
				"FCSupplierInvoiceList");
			// The same handler is also hooked to grid cell double-click below, so the button and
			// double-click behave the same way.
			this.toolBar.AddButton("View Document", Obtaza.PrideLia.Resources.FranchiseIcons.Invoice.ToBitmap(), new EventHandler(viewDocument_Click));

			// Initialize and Add Date Filter event handler.
			transactionFilterControl1.InitializeControl();
			transactionFilterControl1.RefreshClick += new Obtaza.PrideLia.Franchise.UI.Controls.RefreshClickEventHandler(transactionFilterControl1_RefreshClick);

			// Create and Fetch Objects.
			FCSupplierInvoices _objects = new FCSupplierInvoices();
			
			// In pending mode the filter keeps whatever values InitializeControl left and is not
			// reset to the default dates.
			if(showDeleteButton)
			{
				_pendingOnly = true;

				// Adds a suffix to the title the base call set, so the user can tell the two modes
				// apart.
				this.Text = string.Format("{0} (Pending Only)", this.Text);

				_objects.LoadPending(transactionFilterControl1.DateFrom, transactionFilterControl1.DateTo, transactionFilterControl1.DocumentNumber, true);

				// Add Actions and Export Button.
				base.toolBar.AddSeparator();
				this.toolBar.AddButton("Delete Document", Obtaza.PrideLia.Resources.Icons.Symbol_Delete.ToBitmap(), new EventHandler(deleteDocument_Click));
			}
			else
			{
				// Sets the default range before Load, so the first full-mode load already uses it.
				transactionFilterControl1.SetFilters(Obtaza.PrideLia.ComponentManager.DefaultDateFrom, Obtaza.PrideLia.ComponentManager.DefaultDateTo, false);

				_objects.Load(transactionFilterControl1.DateFrom, transactionFilterControl1.DateTo, transactionFilterControl1.DocumentNumber);

				// Add Actions and Export Button.
				base.toolBar.AddSeparator();
				this.toolBar.AddButton("Extended Drill Down Enquiry", Obtaza.PrideLia.Resources.Icons.DrillDown.ToBitmap(), new EventHandler(extendedDrillDownEnquiry_Click));

                // In read-only mode the nominal button is never created, so the field stays null.
                if (!Obtaza.PrideLia.ComponentManager.IsReadOnlyMode)
                {
                    // Add Actions button.
                    base.toolBar.AddSeparator();
                    this._manageNominalToolBarButton = this.toolBar.AddButton("Manage Nominal Details", Obtaza.PrideLia.Resources.Icons.Mapping.ToBitmap(), new EventHandler(maintainDocumentNominal_Click));
                }
			}

            // The grid is initialised before it is filled; RefreshGrid then replaces its rows with
            // the loaded collection.
            fcSupplierInvoiceGrid1.InitializeGrid(false);
            fcSupplierInvoiceGrid1.RefreshGrid(_objects);
			fcSupplierInvoiceGrid1.SubscribeToCellDoubleClickEvent(new XGridControl.CellDoubleClickEventHandler(viewDocument_Click));

			documentDrillDownGrid1.InitializeGrid();
            debitDocumentDrillDownGrid.InitializeGrid();
            creditDocumentDrillDownGrid.InitializeGrid();

			// The handler is subscribed only after the first fill and then called directly once,
			// so the drill-down grids and button state match the row that is current after
			// loading.
			this.fcSupplierInvoiceGrid1.CurrentRowChanged += new System.EventHandler(this.fcSupplierInvoiceGrid1_CurrentRowChanged);
            fcSupplierInvoiceGrid1_CurrentRowChanged(this.fcSupplierInvoiceGrid1, EventArgs.Empty);
		}
		#endregion

		#region Private Methods
		/// <summary>
		/// Rebuilds the collection from the filter's current dates and document number and swaps it
		/// into the grid, using the same branch InitializeForm chose.
		/// </summary>
		private void transactionFilterControl1_RefreshClick(object sender, EventArgs e)
		{
			try
			{
				// Show the user that we are refreshing the data.
				base.CursorBusy();

				// Create and Fetch Objects and Refresh Grid.
				FCSupplierInvoices _objects = new FCSupplierInvoices();

				if(_pendingOnly)
				{
					_objects.LoadPending(transactionFilterControl1.DateFrom, transactionFilterControl1.DateTo, transactionFilterControl1.DocumentNumber, true);
				}
				else
				{
					_objects.Load(transactionFilterControl1.DateFrom, transactionFilterControl1.DateTo, transactionFilterControl1.DocumentNumber);
				}

				fcSupplierInvoiceGrid1.RefreshGrid(_objects);
			}
			catch(Exception _errorException)
			{
				//Manage My Exception
				base.HandleError(_errorException);
			}
			finally
			{
				// Show the user that we are no longer refreshing the data.
				base.CursorDefault();
			}
		}

       private void fcSupplierInvoiceGrid1_CurrentRowChanged(object sender, System.EventArgs e)
		{
			try
			{
				// Show the user that we are refreshing the data.
				base.CursorBusy();

                // CurrentDocument is null when no row is current, for example after a load that
                // returns nothing. In that case the button is disabled and all three drill-down
                // grids are emptied, so they do not show stale data.
                if (fcSupplierInvoiceGrid1.CurrentDocument == null)
                {
                    if (this._manageNominalToolBarButton != null)
                    {
                        this._manageNominalToolBarButton.Enabled = false;
                    }

                    documentDrillDownGrid1.ClearGrid();
                    debitDocumentDrillDownGrid.ClearGrid();
                    creditDocumentDrillDownGrid.ClearGrid();
                }
                else
                {
                    if (this._manageNominalToolBarButton != null)
                    {
                        // Editing nominal details is allowed only while the document is not in the
                        // InSage posted status; for an InSage document the button is disabled.
                        this._manageNominalToolBarButton.Enabled = fcSupplierInvoiceGrid1.CurrentDocument.PostedStatus !=  DocumentPostedStatusEnum.InSage;
                    }

                    // Each tab has its own source: the first grid gets DocumentDrillDown, the
                    // debit tab gets InvoiceDrillDown and the credit tab gets CreditDrillDown.
                    documentDrillDownGrid1.RefreshGrid(fcSupplierInvoiceGrid1.CurrentDocument.DocumentDrillDown);
                    debitDocumentDrillDownGrid.RefreshGrid(fcSupplierInvoiceGrid1.CurrentDocument.InvoiceDrillDown);
                    creditDocumentDrillDownGrid.RefreshGrid(fcSupplierInvoiceGrid1.CurrentDocument.CreditDrillDown);
                }

			}
			catch(Exception _errorException)
			{
				//Manage My Exception
				base.HandleError(_errorException);
			}
			finally
			{
				// Show the user that we are no longer refreshing the data.
				base.CursorDefault();
			}
		}

		private void viewDocument_Click(object sender, EventArgs e)
		{
			try
			{
				// Show the user that we are refreshing the data.
				base.CursorBusy();

				fcSupplierInvoiceGrid1.ViewDocument();
			}
			catch(Exception _errorException)
			{
				//Manage My Exception
				base.HandleError(_errorException);
			}
			finally
			{
				// Show the user that we are no longer refreshing the data.
				base.CursorDefault();
			}
		}

		/// <summary>
		/// Added only in pending mode, so after the delete the grid is reloaded with LoadPending to
		/// match. The delete asks for confirmation first, and asks a second time only when the
		/// invoice has query info attached; cancelling either prompt returns before anything is
		/// deleted.
		/// </summary>
		private void deleteDocument_Click(object sender, EventArgs e)
		{
			try
			{
				// Show the user that we are refreshing the data.
				base.CursorBusy();

				// Check Selected Document.
				if(fcSupplierInvoiceGrid1.CurrentDocument == null)
				{
					// Throwing here goes to the catch below, so HandleError shows the no-selection
					// message and the cursor is still restored.
					throw new Exception(ErrorMessages.Grid_NoItemSelected("Invoice"));
				}

				// Confirm Delete.
				if(!MyMessageBox.IsConfirmed(ConfirmationMessages.ConfirmDeletion(string.Format("Supplier Invoice Number: {0}", fcSupplierInvoiceGrid1.CurrentDocument.DocumentNumber))))
					return;

				// Confirm Delete.
				if(fcSupplierInvoiceGrid1.CurrentDocument.HasQueryInfo && !MyMessageBox.IsConfirmed(string.Format("The supplier Invoice has a Customer Service Request attached:{0}{0}Are you sure you want to continue?", Environment.NewLine)))
					return;

				// Create and Delete Object, refresh grid.
				FCSupplierInvoices _objects = new FCSupplierInvoices();
				// The ID is read before the reload replaces the grid's rows, because
				// CurrentDocument refers to rows that are about to be replaced.
				_objects.DeleteFull(fcSupplierInvoiceGrid1.CurrentDocument.SupplierInvoiceID);
				_objects.LoadPending(transactionFilterControl1.DateFrom, transactionFilterControl1.DateTo, transactionFilterControl1.DocumentNumber, true);
				fcSupplierInvoiceGrid1.RefreshGrid(_objects);
			}
			catch(Exception _errorException)
			{
				//Manage My Exception
				base.HandleError(_errorException);
			}
			finally
			{
				// Show the user that we are no longer refreshing the data.
				base.CursorDefault();
			}
		}

		/// <summary>
		/// Opens the nominal editor for the current invoice as a modal dialog and then reloads the
		/// list through the filter control, so any changes show up in the grid.
		/// </summary>
		private void maintainDocumentNominal_Click(object sender, EventArgs e)
		{
			try
			{
				// Show the user that we are refreshing the data.
				base.CursorBusy();

				// Check Selected Document.
				if(fcSupplierInvoiceGrid1.CurrentDocument == null)
				{
					throw new Exception(ErrorMessages.Grid_NoItemSelected("Invoice"));
				}

				// Create and Display Edit Form.
				ManagePendingNominalForm _form = new ManagePendingNominalForm();
				_form.InitializeForm(fcSupplierInvoiceGrid1.CurrentDocument);
				// ShowDialog blocks until the editor closes, so the refresh below runs only after
				// editing is finished.
				_form.ShowDialog();


				// Refresh/Update grid.
				transactionFilterControl1.PerformRefreshClick();
				
			}
			catch(Exception _errorException)
			{
				//Manage My Exception
				base.HandleError(_errorException);
			}
			finally
			{
				// Show the user that we are no longer refreshing the data.
				base.CursorDefault();
			}
		}

		/// <summary>
		/// Opens a separate modal enquiry form that does not depend on the selected invoice.
		/// </summary>
		private void extendedDrillDownEnquiry_Click(object sender, EventArgs e)
		{
			try
			{
				// Show the user that we are refreshing the data.
				base.CursorBusy();

				DrillDownEnquiryForm _form = new DrillDownEnquiryForm();
				_form.InitializeForm();
				_form.ShowDialog();
			}
			catch(Exception _errorException)
			{
				//Manage My Exception
				base.HandleError(_errorException);
			}
			finally
			{
				// Show the user that we are no longer refreshing the data.
				base.CursorDefault();
			}
		}
		#endregion

		#region Dispose
		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			// The designer's components container is released only on an explicit dispose
			// (disposing true); the base class handles the rest either way.
			if( disposing )
			{
				if (components != null) 
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}
		#endregion

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
            this.fcSupplierInvoiceGrid1 = new Obtaza.PrideLia.Franchise.UI.Grids.FCSupplierInvoiceGrid();
            this.dataRowTemplate1 = new Xceed.Grid.DataRow();
            this.groupByRow1 = new Xceed.Grid.GroupByRow();
            this.columnManagerRow1 = new Xceed.Grid.ColumnManagerRow();
            this.documentDrillDownGrid1 = new Obtaza.PrideLia.Franchise.UI.Grids.DocumentDrillDownGrid();
            this.dataRowTemplate2 = new Xceed.Grid.DataRow();
            this.groupByRow2 = new Xceed.Grid.GroupByRow();
            this.columnManagerRow2 = new Xceed.Grid.ColumnManagerRow();
            this.splitContainer1 = new System.Windows.Forms.SplitContainer();
            this.xtraTabControl1 = new DevExpress.XtraTab.XtraTabControl();
            this.drillDownSummaryPage = new DevExpress.XtraTab.XtraTabPage();
            this.debitDrillDownSummaryPage = new DevExpress.XtraTab.XtraTabPage();
            this.debitDocumentDrillDownGrid = new Obtaza.PrideLia.Franchise.UI.Grids.DocumentDrillDownGrid();
            this.dataRow1 = new Xceed.Grid.DataRow();
            this.groupByRow3 = new Xceed.Grid.GroupByRow();
            this.columnManagerRow3 = new Xceed.Grid.ColumnManagerRow();
            this.creditDrillDownSummaryPage = new DevExpress.XtraTab.XtraTabPage();
            this.creditDocumentDrillDownGrid = new Obtaza.PrideLia.Franchise.UI.Grids.DocumentDrillDownGrid();
            this.dataRow2 = new Xceed.Grid.DataRow();
            this.groupByRow4 = new Xceed.Grid.GroupByRow();
            this.columnManagerRow4 = new Xceed.Grid.ColumnManagerRow();
            this.transactionFilterControl1 = new Obtaza.PrideLia.Franchise.UI.Controls.TransactionFilterControl();
            ((System.ComponentModel.ISupportInitialize)(this.mainContainerPanel)).BeginInit();
            this.mainContainerPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.fcSupplierInvoiceGrid1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.dataRowTemplate1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.columnManagerRow1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.documentDrillDownGrid1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.dataRowTemplate2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.columnManagerRow2)).BeginInit();
            this.splitContainer1.Panel1.SuspendLayout();
            this.splitContainer1.Panel2.SuspendLayout();
            this.splitContainer1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.xtraTabControl1)).BeginInit();
            this.xtraTabControl1.SuspendLayout();
            this.drillDownSummaryPage.SuspendLayout();
            this.debitDrillDownSummaryPage.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.debitDocumentDrillDownGrid)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.dataRow1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.columnManagerRow3)).BeginInit();
            this.creditDrillDownSummaryPage.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.creditDocumentDrillDownGrid)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.dataRow2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.columnManagerRow4)).BeginInit();
            this.SuspendLayout();
            // 
            // mainContainerPanel
            // 
            this.mainContainerPanel.Controls.Add(this.splitContainer1);
            this.mainContainerPanel.Controls.Add(this.transactionFilterControl1);
            // 
            // fcSupplierInvoiceGrid1
            // 
            this.fcSupplierInvoiceGrid1.DataRowTemplate = this.dataRowTemplate1;
            this.fcSupplierInvoiceGrid1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.fcSupplierInvoiceGrid1.FixedHeaderRows.Add(this.groupByRow1);
            this.fcSupplierInvoiceGrid1.FixedHeaderRows.Add(this.columnManagerRow1);
            this.fcSupplierInvoiceGrid1.InsertionRow = null;
            this.fcSupplierInvoiceGrid1.IsReadOnly = true;
            this.fcSupplierInvoiceGrid1.Location = new System.Drawing.Point(0, 0);
            this.fcSupplierInvoiceGrid1.Name = "fcSupplierInvoiceGrid1";
            this.fcSupplierInvoiceGrid1.Size = new System.Drawing.Size(880, 338);
            this.fcSupplierInvoiceGrid1.TabIndex = 0;
            // 
            // documentDrillDownGrid1
            // 
            this.documentDrillDownGrid1.DataRowTemplate = this.dataRowTemplate2;
            this.documentDrillDownGrid1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.documentDrillDownGrid1.FixedHeaderRows.Add(this.groupByRow2);
            this.documentDrillDownGrid1.FixedHeaderRows.Add(this.columnManagerRow2);
            this.documentDrillDownGrid1.InsertionRow = null;
            this.documentDrillDownGrid1.IsReadOnly = true;
            this.documentDrillDownGrid1.Location = new System.Drawing.Point(0, 0);
            this.documentDrillDownGrid1.Name = "documentDrillDownGrid1";
            this.documentDrillDownGrid1.Size = new System.Drawing.Size(873, 173);
            this.documentDrillDownGrid1.TabIndex = 3;
            this.groupByRow2.Visible = false;
            // 
            // splitContainer1
            // 
            this.splitContainer1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.splitContainer1.Location = new System.Drawing.Point(2, 41);
            this.splitContainer1.Name = "splitContainer1";
            this.splitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal;
            // 
            // splitContainer1.Panel1
            // 
            this.splitContainer1.Panel1.Controls.Add(this.fcSupplierInvoiceGrid1);
            // 
            // splitContainer1.Panel2
            // 
            this.splitContainer1.Panel2.Controls.Add(this.xtraTabControl1);
            this.splitContainer1.Size = new System.Drawing.Size(880, 544);
            this.splitContainer1.SplitterDistance = 338;
            this.splitContainer1.TabIndex = 4;
            // 
            // xtraTabControl1
            // 
            this.xtraTabControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.xtraTabControl1.HeaderLocation = DevExpress.XtraTab.TabHeaderLocation.Bottom;
            this.xtraTabControl1.Location = new System.Drawing.Point(0, 0);
            this.xtraTabControl1.Name = "xtraTabControl1";
            this.xtraTabControl1.SelectedTabPage = this.drillDownSummaryPage;
            this.xtraTabControl1.Size = new System.Drawing.Size(880, 202);
            this.xtraTabControl1.TabIndex = 4;
            this.xtraTabControl1.TabPages.AddRange(new DevExpress.XtraTab.XtraTabPage[] {
            this.drillDownSummaryPage,
            this.debitDrillDownSummaryPage,
            this.creditDrillDownSummaryPage});
            // 
            // drillDownSummaryPage
            // 
            this.drillDownSummaryPage.Controls.Add(this.documentDrillDownGrid1);
            this.drillDownSummaryPage.Name = "drillDownSummaryPage";
            this.drillDownSummaryPage.Size = new System.Drawing.Size(873, 173);
            this.drillDownSummaryPage.Text = "Nominal && Tax Drill Down";
            // 
            // debitDrillDownSummaryPage
            // 
            this.debitDrillDownSummaryPage.Controls.Add(this.debitDocumentDrillDownGrid);
            this.debitDrillDownSummaryPage.Name = "debitDrillDownSummaryPage";
            this.debitDrillDownSummaryPage.Size = new System.Drawing.Size(873, 173);
            this.debitDrillDownSummaryPage.Text = "Debit Nominal && Tax Drill Down";
            // 
            // debitDocumentDrillDownGrid
            // 
            this.debitDocumentDrillDownGrid.DataRowTemplate = this.dataRow1;
            this.debitDocumentDrillDownGrid.Dock = System.Windows.Forms.DockStyle.Fill;
            this.debitDocumentDrillDownGrid.FixedHeaderRows.Add(this.groupByRow3);
            this.debitDocumentDrillDownGrid.FixedHeaderRows.Add(this.columnManagerRow3);
            this.debitDocumentDrillDownGrid.InsertionRow = null;
            this.debitDocumentDrillDownGrid.IsReadOnly = true;
            this.debitDocumentDrillDownGrid.Location = new System.Drawing.Point(0, 0);
            this.debitDocumentDrillDownGrid.Name = "debitDocumentDrillDownGrid";
            this.debitDocumentDrillDownGrid.Size = new System.Drawing.Size(873, 173);
            this.debitDocumentDrillDownGrid.TabIndex = 4;
            this.groupByRow3.Visible = false;
            // 
            // creditDrillDownSummaryPage
            // 
            this.creditDrillDownSummaryPage.Controls.Add(this.creditDocumentDrillDownGrid);
            this.creditDrillDownSummaryPage.Name = "creditDrillDownSummaryPage";
            this.creditDrillDownSummaryPage.Size = new System.Drawing.Size(873, 173);
            this.creditDrillDownSummaryPage.Text = "Credit Nominal && Tax Drill Down";
            // 
            // creditDocumentDrillDownGrid
            // 
            this.creditDocumentDrillDownGrid.DataRowTemplate = this.dataRow2;
            this.creditDocumentDrillDownGrid.Dock = System.Windows.Forms.DockStyle.Fill;
            this.creditDocumentDrillDownGrid.FixedHeaderRows.Add(this.groupByRow4);
            this.creditDocumentDrillDownGrid.FixedHeaderRows.Add(this.columnManagerRow4);
            this.creditDocumentDrillDownGrid.InsertionRow = null;
            this.creditDocumentDrillDownGrid.IsReadOnly = true;
            this.creditDocumentDrillDownGrid.Location = new System.Drawing.Point(0, 0);
            this.creditDocumentDrillDownGrid.Name = "creditDocumentDrillDownGrid";
            this.creditDocumentDrillDownGrid.Size = new System.Drawing.Size(873, 173);
            this.creditDocumentDrillDownGrid.TabIndex = 5;
            this.groupByRow4.Visible = false;
            // 
            // transactionFilterControl1
            // 
            this.transactionFilterControl1.BackColor = System.Drawing.Color.Transparent;
            this.transactionFilterControl1.Dock = System.Windows.Forms.DockStyle.Top;
            this.transactionFilterControl1.Location = new System.Drawing.Point(2, 2);
            this.transactionFilterControl1.Name = "transactionFilterControl1";
            this.transactionFilterControl1.Size = new System.Drawing.Size(880, 39);
            this.transactionFilterControl1.TabIndex = 0;
            // 
            // SupplierInvoiceListForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(884, 662);
            this.Name = "SupplierInvoiceListForm";
            this.Text = "ImportedFilesForm";
            ((System.ComponentModel.ISupportInitialize)(this.mainContainerPanel)).EndInit();
            this.mainContainerPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.fcSupplierInvoiceGrid1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.dataRowTemplate1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.columnManagerRow1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.documentDrillDownGrid1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.dataRowTemplate2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.columnManagerRow2)).EndInit();
            this.splitContainer1.Panel1.ResumeLayout(false);
            this.splitContainer1.Panel2.ResumeLayout(false);
            this.splitContainer1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.xtraTabControl1)).EndInit();
            this.xtraTabControl1.ResumeLayout(false);
            this.drillDownSummaryPage.ResumeLayout(false);
            this.debitDrillDownSummaryPage.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.debitDocumentDrillDownGrid)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.dataRow1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.columnManagerRow3)).EndInit();
            this.creditDrillDownSummaryPage.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.creditDocumentDrillDownGrid)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.dataRow2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.columnManagerRow4)).EndInit();
            this.ResumeLayout(false);

		}
		#endregion
	}
}
