/*
 * Collects a CSV file path and a reference number of at most 20 characters, then on Save reads the
 * file into a supplier invoice and opens it in a SupplierInvoiceForm. InitializeForm must run
 * after the constructor, because it sets the file filter and starting path and attaches both
 * handlers. Picking a file proposes a default reference, and either button closes the form unless
 * an exception is raised first.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using Obtaza.PrideLia.Franchise.BusinessObjects;
using Obtaza.PrideLia.Franchise.DTS;
using Obtaza.PrideLia.Resources;
using Obtaza.PrideLia.UI.Controls;
using Obtaza.PrideLia.UI.Forms;

namespace Obtaza.PrideLia.Franchise.UI.Forms
{
    /// <summary>
    /// Summary description for ImportFileForm.
    /// </summary>
    public partial class ImportFileForm : FormBase
    {
        #region Windows Form Designer generated code

        public ImportFileForm()
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
		}

		/// <summary>
		/// The starting path comes from the shared ImportPath parameter.
		/// </summary>
		public void InitializeForm()
		{
            Text = "Import Supplier File";

            titlePanel1.TitleImage = FranchiseIcons.Invoice.ToBitmap();
            browseButtonEdit1.BrowseType = BrowseButtonEditTypeEnum.OpenFile;
            browseButtonEdit1.Filter = "CSV Files (*.csv) | *.csv";
            // The handler is attached only after this line, so the preset path does not trigger a
            // default reference.
            browseButtonEdit1.Text = Obtaza.PrideLia.Franchise.ComponentManager.ParameterInfo.ImportPath;
            browseButtonEdit1.EditValueChanged += new EventHandler(browseButtonEdit1_EditValueChanged);

            dialogButtonPanel1.ButtonClick += new ButtonClickEventHandler(dialogButtonPanel1_ButtonClick);
		}

        #endregion

        private void browseButtonEdit1_EditValueChanged(object sender, EventArgs e)
        {
            try
            {
                this.CursorBusy();

                // A reference is filled only while the box is empty, so a typed value is never
                // overwritten, and choosing a second file keeps the first default.
                if (string.IsNullOrEmpty(textEdit1.Text))
                {
                    textEdit1.Text = MBImportFileManager.GetDefaultInvoiceNo(browseButtonEdit1.Text);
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

        private void dialogButtonPanel1_ButtonClick(object sender, DialogButtonPanelClickEventArgs e)
        {
            try
            {
                this.CursorBusy();

                // Any other button skips the import and just closes the form.
                if (e.Button == DialogButtonEnum.Save)
                {
                    MBImportFileManager fManager = new MBImportFileManager(browseButtonEdit1.Text, textEdit1.Text);
                    fManager.ReadFile();
                    ComponentManager.ManageMissMapping();

                    SupplierInvoiceForm form = new SupplierInvoiceForm();
                    // Passing true marks a first import, so SupplierInvoiceForm does not reload
                    // query info on its first refresh.
                    form.InitializeForm(fManager.SupplierInvoice,true);
                    form.ShowDialog();
                }
                // Reached only when nothing above threw, so after an error the form stays open for
                // another try.
                this.Close();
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
    }
}
