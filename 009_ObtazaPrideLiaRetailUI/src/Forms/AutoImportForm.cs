/*
 * Shows a grid of automated sales import log entries, with toolbar content that depends on whether
 * the automated import service reports Running. InitializeForm must be called after the
 * constructor, because the constructor only builds the controls. InitializeForm sets up the grid
 * and toolbar, loads the log and hooks the grid's double-click, which opens AutoImportLogShopForm
 * for the chosen entry. Starting the automated import only sets DialogResult to OK, so the form
 * that showed this one has to act on that result.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Data;
using System.Windows.Forms;
using Obtaza.PrideLia.UI;
using Obtaza.PrideLia.UI.Forms;
using Obtaza.PrideLia.UI.Grids;

using Obtaza.Windows.Forms;
using Obtaza.PrideLia.Resources;
using Obtaza.PrideLia.Retail.BusinessObjects;
using Obtaza.PrideLia.Retail.SageLink;
using Obtaza.PrideLia.Retail.UI;
using Obtaza.PrideLia.Retail.UI.Grids;
using Obtaza.PrideLia.Retail.PersistentObjects;
using Obtaza.PrideLia.Retail.DTS;
using static Obtaza.PrideLia.Retail.DTS.AutoImport;


namespace Obtaza.PrideLia.Retail.UI.Forms
{
	public class AutoImportForm : ContentFormBase
	{
        private System.ComponentModel.IContainer components;
        private AutoImportLogGrid rcAutoImportLogGrid1;
        private Xceed.Grid.DataRow dataRowTemplate1;
        private Xceed.Grid.GroupByRow groupByRow1;
        private Xceed.Grid.ColumnManagerRow columnManagerRow1;

		public AutoImportForm()
		{
			InitializeComponent();
		}

		/// <summary>
		/// The toolbar is built from the service status at the moment of this call, and no other
		/// method here rebuilds it.
		/// </summary>
		public void InitializeForm()
		{
			Text = "Automated Sales Import History";
			Size = Obtaza.PrideLia.UI.ComponentManager.GetScreenSize(Obtaza.PrideLia.UI.ComponentManager.ScreenSizeEnum.Small);

            this.rcAutoImportLogGrid1.InitializeGrid();

            // While the service is running, only a label is added, so neither import button is
            // offered from this form.
            if (Service.Status == AutoImportServiceStatusEnum.Running)
            {
                this.toolBar.AddLabel(ToolStripItemAlignment.Left, ToolStripItemDisplayStyle.ImageAndText, "Automated import is currently running", string.Empty, Icons.Symbol_Refresh.ToBitmap());
            }

            else
            {
                ToolStripLabel headerLabel = this.toolBar.AddLabel(ToolStripItemAlignment.Left, ToolStripItemDisplayStyle.ImageAndText, "Automated Sales Import History", "The list below shows the history of the latest automated imports", (Icons.File_ViewImported).ToBitmap());
                headerLabel.Font = new Font(headerLabel.Font.FontFamily, 11, FontStyle.Bold);
                headerLabel.ForeColor = Color.Teal;
        
                this.toolBar.AddButton(ToolStripItemAlignment.Right, ToolStripItemDisplayStyle.ImageAndText, "Import File Manually", "", Icons.File_Import.ToBitmap(), new EventHandler(toolBar_ImportManualFile));
                this.toolBar.AddSeparator(ToolStripItemAlignment.Right);
                this.toolBar.AddButton(ToolStripItemAlignment.Right, ToolStripItemDisplayStyle.ImageAndText, "Start Automated Import", "", Icons.File_AutoImport.ToBitmap(), new EventHandler(toolBar_StartService));
            }

            // The entries from LoadLast are handed whole to RefreshGrid, which fills the grid
            // prepared by InitializeGrid above.
            RCAutoImportLogs _log = new RCAutoImportLogs();
            _log.LoadLast();
            
            this.rcAutoImportLogGrid1.RefreshGrid(_log);
            this.rcAutoImportLogGrid1.SubscribeToCellDoubleClickEvent(new Obtaza.Windows.Forms.XGrid.XGridControl.CellDoubleClickEventHandler(grid_DooubleClick));
		}

        private void toolBar_StartService(object sender, EventArgs e)
        {
            try
            {
                this.CursorBusy();

                // Returning here when the user declines still runs the finally block, so the
                // cursor is restored.
                if (!MyMessageBox.IsConfirmed("Are you sure you want to start the automated import now?")) return;

                // On a form shown with ShowDialog, setting DialogResult closes it and returns OK
                // to the caller. Nothing here starts the service itself.
                this.DialogResult = DialogResult.OK;
            }
            catch (Exception ex)
            {
                this.HandleError(ex);
            }
            finally
            {
                this.CursorDefault();
            }
        }

        private void grid_DooubleClick(object sender, EventArgs e)
        {
            try
            {
                this.CursorBusy();

                // Header and group-by rows also take double-clicks, so only a data row opens the
                // dialog. CurrentAutoImportLog is taken from that current row.
                if (this.rcAutoImportLogGrid1.IsCurrentRowDataRow())
                {
                    AutoImportLogShopForm f = new AutoImportLogShopForm();
                    f.InitializeForm(this.rcAutoImportLogGrid1.CurrentAutoImportLog);
                    f.ShowDialog();
                }
            }
            catch (Exception ex)
            {
                this.HandleError(ex);
            }
            finally
            {
                this.CursorDefault();
            }
        }

        private void toolBar_ImportManualFile(object sender, EventArgs e)
        {
            try
            {
                this.CursorBusy();

                // The import dialog is modal, so control returns only after it closes. The log
                // grid is not reloaded afterwards.
                ImportFileForm f = new ImportFileForm();
                f.InitializeForm();
                f.ShowDialog();
            }
            catch (Exception ex)
            {
                this.HandleError(ex);
            }
            finally
            {
                this.CursorDefault();
            }
        }

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			// Components are released only when disposing is true, while base.Dispose runs in both
			// cases.
			if( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

        #region Component Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.rcAutoImportLogGrid1 = new Obtaza.PrideLia.Retail.UI.Grids.AutoImportLogGrid();
            this.dataRowTemplate1 = new Xceed.Grid.DataRow();
            this.groupByRow1 = new Xceed.Grid.GroupByRow();
            this.columnManagerRow1 = new Xceed.Grid.ColumnManagerRow();
            ((System.ComponentModel.ISupportInitialize)(this.mainContainerPanel)).BeginInit();
            this.mainContainerPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.rcAutoImportLogGrid1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.dataRowTemplate1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.columnManagerRow1)).BeginInit();
            this.SuspendLayout();
            // 
            // mainContainerPanel
            // 
            this.mainContainerPanel.Controls.Add(this.rcAutoImportLogGrid1);
            // 
            // rcAutoImportLogGrid1
            // 
            this.rcAutoImportLogGrid1.DataRowTemplate = this.dataRowTemplate1;
            this.rcAutoImportLogGrid1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.rcAutoImportLogGrid1.FixedHeaderRows.Add(this.groupByRow1);
            this.rcAutoImportLogGrid1.FixedHeaderRows.Add(this.columnManagerRow1);
            this.rcAutoImportLogGrid1.GroupByRowBaseColor = System.Drawing.Color.FromArgb(((int)(((byte)(99)))), ((int)(((byte)(177)))), ((int)(((byte)(177)))));
            this.rcAutoImportLogGrid1.GroupByRowVisible = true;
            this.rcAutoImportLogGrid1.InsertionRow = null;
            this.rcAutoImportLogGrid1.IsReadOnly = true;
            this.rcAutoImportLogGrid1.Location = new System.Drawing.Point(2, 2);
            this.rcAutoImportLogGrid1.Name = "rcAutoImportLogGrid1";
            this.rcAutoImportLogGrid1.Size = new System.Drawing.Size(880, 583);
            this.rcAutoImportLogGrid1.TabIndex = 1;
            // 
            // AutoImportForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(884, 662);
            this.Name = "AutoImportHistoryForm";
            this.Text = "AutomatedImportForm";
            ((System.ComponentModel.ISupportInitialize)(this.mainContainerPanel)).EndInit();
            this.mainContainerPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.rcAutoImportLogGrid1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.dataRowTemplate1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.columnManagerRow1)).EndInit();
            this.ResumeLayout(false);

        }
        #endregion
	}
}
