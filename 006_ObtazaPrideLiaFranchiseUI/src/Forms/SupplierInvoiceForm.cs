/*
 * Shows one supplier invoice with its document grid, header details and query information, and
 * builds the toolbar according to whether the invoice has an error. InitializeForm stores the
 * invoice, which every handler then reads, so it must be called before the form is shown.
 * RefreshData reloads query info unless this is the first import, then passes the invoice to the
 * controls. An invoice with an error gets error columns, a support-mail button and a single error
 * message when the form is first activated.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using Obtaza.Data.Core;
using Obtaza.PrideLia.DTS;
using Obtaza.PrideLia.Franchise.BusinessObjects;
using Obtaza.PrideLia.Franchise.SageLink;
using Obtaza.PrideLia.Resources;
using Obtaza.PrideLia.UI.Forms;
using Obtaza.Windows.Forms;

namespace Obtaza.PrideLia.Franchise.UI.Forms
{
    /// <summary>
    /// Summary description for SupplierInvoiceForm.
    /// </summary>
    public partial class SupplierInvoiceForm : ContentFormBase
    {
        /// <summary>
        /// Activated fires every time the form regains focus, so this flag makes sure the import
        /// error message is shown only once.
        /// </summary>
        private bool _formActivated;
        private FCSupplierInvoice _supplierInvoice;
        #region Windows Form Designer generated code

        public SupplierInvoiceForm()
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
		}

        /// <summary>
        /// Treats the invoice as not freshly imported, so the first refresh reloads its query info.
        /// </summary>
        public void InitializeForm(FCSupplierInvoice supplierInvoice)
        {
            InitializeForm(supplierInvoice, false);
        }

		public void InitializeForm(FCSupplierInvoice supplierInvoice, bool isFirstImport)
		{
            _supplierInvoice = supplierInvoice;
            

            // The title includes the document number, for example "Supplier Invoice Details
            // [12345]".
            InitializeForm(string.Format("Supplier Invoice Details [{0}]", supplierInvoice.DocumentNumber));

            this.Size = Obtaza.PrideLia.UI.ComponentManager.GetScreenSize(Obtaza.PrideLia.UI.ComponentManager.ScreenSizeEnum.FacebookSize);

            documentsViewerControl1.InitializeControl(false, false);
            documentDetailsControl1.InitializeControl();
            // The query control receives the invoice and the first-import flag directly, so
            // RefreshData can skip refreshing it on a first import.
            documentQueryInfoControl1.InitializeControl(supplierInvoice, isFirstImport);
            // When the query control refreshes itself, the whole form refreshes, reloading query
            // info.
            documentQueryInfoControl1.ControlRefreshed += new Controls.ControlRefreshedEventHandler(documentQueryInfoControl1_ControlRefreshed);

            // The grid export button uses the shared ExportPath parameter and the type name
            // FCSupplierInvoice.
            toolBar.AddGridExtensionButton((Obtaza.PrideLia.UI.Grids.XGridBase)documentsViewerControl1.DocumentsGrid, Obtaza.PrideLia.Franchise.ComponentManager.ParameterInfo.ExportPath, typeof(FCSupplierInvoice).Name);
            toolBar.AddButton("View Document", FranchiseIcons.Invoice.ToBitmap(), viewDocument_Click);


            // The two branches exclude each other: an invoice with an error never gets the
            // drill-down or query-request buttons, and one without an error never gets the
            // support-mail button.
            if (supplierInvoice.HasError)
            {
                this.documentsViewerControl1.ShowErrorColunns();
                this.toolBar.AddSeparator();
                this.toolBar.AddButton("Mail Obderix Support", Icons.EnvisageSupportMail.ToBitmap(), documentObtazaQuery_Click);
                // The error message waits for activation so it appears once the form is on screen,
                // not while InitializeForm is still running.
                this.Activated += new EventHandler(SupplierInvoiceForm_Activated); 
            }
            else
            {
                this.toolBar.AddSeparator();
                this.toolBar.AddButton("Extended Drill Down Enquiry", Icons.DrillDown.ToBitmap(), extendedDrillDownEnquiry_Click);
                // This check runs once, when the form is built. Later refreshes do not add or
                // remove the button.
                if (!supplierInvoice.HasQueryInfo)
                {
                    this.toolBar.AddSeparator();
                    this.toolBar.AddButton("Send Customer Service Request to Martin Brower", Icons.QueryLogged.ToBitmap(), documentQuery_Click);
                }
            }

            // On a first import the query info reload and the query control refresh are skipped.
            RefreshData(isFirstImport);
		}

        #endregion

        #region Control Event Handlers

        private void SupplierInvoiceForm_Activated(object sender, EventArgs e)
        {
            try
            {
                
                if (_formActivated) return;
                _formActivated = true;
                if (this._supplierInvoice.HasError)
                {
                    MyMessageBox.ErrorBox(ErrorMessages.SupplierImportFileFailed());
                }
            }
            catch (Exception)
            {

            }
        }

        private void documentQueryInfoControl1_ControlRefreshed(object sender, EventArgs e)
        {
            try
            {
                this.CursorBusy();
                // RefreshData() passes false, so the query info is reloaded and all three controls
                // are refreshed.
                RefreshData();
            }
            catch (Exception exception)
            {
                this.HandleError(exception);
            }
            finally
            {
                this.CursorDefault();
            }
        }

        private void viewDocument_Click(object sender, EventArgs e)
        {
            try
            {
                this.CursorBusy();
                documentsViewerControl1.ViewDocument();
            }
            catch (Exception exception)
            {
                this.HandleError(exception);
            }
            finally
            {
                this.CursorDefault();
            }
        }
        
        private void extendedDrillDownEnquiry_Click(object sender, EventArgs e)
        {
            try
            {
                this.CursorBusy();
                DrillDownEnquiryForm form = new DrillDownEnquiryForm();
                form.InitializeForm(_supplierInvoice);
                form.ShowDialog();
            }
            catch (Exception exception)
            {
                this.HandleError(exception);
            }
            finally
            {
                this.CursorDefault();
            }
    
        }

        private void documentQuery_Click(object sender, EventArgs e)
        {
            try
            {
                this.CursorBusy();

                AddQueryForm form = new AddQueryForm();
                form.InitializeForm(_supplierInvoice);
                form.ShowDialog();

                // Refreshes after the dialog closes so a newly added query shows in the controls.
                RefreshData();
            }
            catch (Exception exception)
            {
                this.HandleError(exception);
            }
            finally
            {
                this.CursorDefault();
            }
        }

        private void documentObtazaQuery_Click(object sender, EventArgs e)
        {
            try
            {
                this.CursorBusy();

                // The button is disabled only when sending returns true, so the user can try again
                // if it returns false. The sender is treated as a ToolStripItem.
                if (DocumentQueryEMailService.SendObtazaSupportMail(_supplierInvoice))
                {
                    ((ToolStripItem)sender).Enabled = false;
                }

            }
            catch (Exception exception)
            {
                this.HandleError(exception);
            }
            finally
            {
                this.CursorDefault();
            }
        }
        #endregion

        #region Private Methods

        private void RefreshData()
        {
            this.RefreshData(false);
        }

        /// <summary>
        /// Query info is reloaded before the controls are refreshed, so they show the latest data.
        /// With isFirstImport set to true, only the details and document grid are refreshed from
        /// the invoice as it stands.
        /// </summary>
        private void RefreshData(bool isFirstImport)
        {
            if (!isFirstImport)
            {
                _supplierInvoice.RefreshQueryInfo();
            }

            documentDetailsControl1.RefreshControl(_supplierInvoice);
            documentsViewerControl1.RefreshControl(_supplierInvoice.Documents);
            if (!isFirstImport)
            {
                documentQueryInfoControl1.RefreshControl(_supplierInvoice);
            }
        }
        #endregion
    }
}
