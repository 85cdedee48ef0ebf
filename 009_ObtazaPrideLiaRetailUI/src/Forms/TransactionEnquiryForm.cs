/*
 * Lets the user filter sales transactions by shop, date range and transaction type, then shows the
 * matching summary rows in a grid, optionally broken down by day. InitializeForm must be called
 * after the constructor. It adds the export and by-day toolbar buttons, sets up the filter control
 * and grid, wires their events and presets the filter dates to the previous calendar month. The
 * filter's refresh click and toggling the by-day button both go through RefreshData, which queries
 * TransactionEnquriyManager with the current filter values and reloads the grid. Double-clicking a
 * data row opens TransactionSummaryForm for that row's shop and dates.
 */
using System;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using Obtaza.Windows.Forms.XGrid;
using Obtaza.Windows.Forms.XGrid.Builder;
using Obtaza.PrideLia.UI;
using Obtaza.PrideLia.UI.Forms;
using Obtaza.PrideLia.UI.Controls;
using Obtaza.PrideLia.UI.Grids;
using Obtaza.Windows.Forms;
using Obtaza.PrideLia.Resources;

using Obtaza.PrideLia.Retail.PersistentObjects;
using Obtaza.PrideLia.Retail.BusinessObjects;
using Obtaza.PrideLia.Retail.SageLink;
using Obtaza.PrideLia.Retail.UI.Grids;
using Obtaza.PrideLia.Retail.UI.Controls;

using Obtaza.SageL50v28;
using SEConsts = Obtaza.SageL50v28.Consts;
using SageL50Shell.Core;
using Xceed.Grid;


namespace Obtaza.PrideLia.Retail.UI.Forms
{
	public class TransactionEnquiryForm : ContentFormBase
	{
		private System.Windows.Forms.ToolStripButton _showDetailed;
		private System.ComponentModel.IContainer components;
        private TransactionEnquriyGrid transactionEnquriyGrid1;
        private Xceed.Grid.DataRow dataRowTemplate1;
        private GroupByRow groupByRow1;
        private ColumnManagerRow columnManagerRow1;
		private TransactionFilterControl transactionFilterControl1;

		public TransactionEnquiryForm()
		{
			InitializeComponent();
		}

		public void InitializeForm()
		{
			Text = "Transactions extended summary enquiry";
            this.Size = Obtaza.PrideLia.UI.ComponentManager.GetScreenSize(Obtaza.PrideLia.UI.ComponentManager.ScreenSizeEnum.Normal);

            toolBar.AddGridExtensionButton(this.transactionEnquriyGrid1, Retail.ComponentManager.ParameterInfo.ExportPath, "SalesTranSummary");
            
			this._showDetailed = this.toolBar.AddButton("Run Report By Day", Icons.DrillDown.ToBitmap(),
				new EventHandler(this._toolBar_showDetailed_Click));
			// With CheckOnClick, each click flips Checked before the Click event is raised, so
			// RefreshData already sees the new state.
			this._showDetailed.CheckOnClick = true;

            this.transactionFilterControl1.InitializeControl();
			this.transactionEnquriyGrid1.InitializeGrid();
            this.transactionEnquriyGrid1.SubscribeToCellDoubleClickEvent(new Obtaza.Windows.Forms.XGrid.XGridControl.CellDoubleClickEventHandler(_grid_DoubleClick));
		
			this.transactionFilterControl1.RefreshClick +=
				new Obtaza.PrideLia.Retail.UI.Controls.RefreshClickEventHandler(transactionFilterControl1_RefreshClick);

			DateTime nowDate = Obtaza.PrideLia.DemoHelper.GetDemoTodayDate ();
			//set the default to give them the previous calendar month instead
			DateTime defFromDate = new DateTime(nowDate.AddMonths(-1).Year, nowDate.AddMonths(-1).Month, 1);
			// The day before the first of the next month is the month's last day, whatever its
			// length. For example, if today is in January, AddMonths(-1) lands in December of the
			// year before, giving a range from 1 December to 31 December.
			DateTime deftoDate	 = defFromDate.AddMonths(1).AddDays(-1);

			this.transactionFilterControl1.SetFilters(0, defFromDate, deftoDate, TransactionTypeEnum.Any);
		}


		private void transactionFilterControl1_RefreshClick(object sender, EventArgs e)
		{
			this.RefreshData();
		}

		private void _toolBar_showDetailed_Click(object sender, EventArgs e)
		{
			this.RefreshData();
		}

		private void _grid_DoubleClick(object sender, EventArgs e)
		{
			try
			{
				this.CursorBusy();

				// With no current data row, for example after a double-click on a header row,
				// nothing opens.
				if(this.transactionEnquriyGrid1.CurrentDataRow == null)
					return;

				// Cells are looked up by column name, so "ShopID", "Date From" and "Date To" must
				// match the columns the grid defines.
				int shopID = transactionEnquriyGrid1.GetCellValueAsInteger("ShopID", this.transactionEnquriyGrid1.CurrentDataRow);
				DateTime dateFrom = transactionEnquriyGrid1.GetCellValueAsDate("Date From", transactionEnquriyGrid1.CurrentDataRow);
				DateTime dateTo = transactionEnquriyGrid1.GetCellValueAsDate("Date To", transactionEnquriyGrid1.CurrentDataRow);

				TransactionSummaryForm form = new TransactionSummaryForm();
				form.InitializeForm(shopID, dateFrom, dateTo, false);
				form.ShowDialog();

			}
			catch(Exception ex)
			{
				this.HandleError(ex);
			}
			finally
			{
				this.CursorDefault();
			}
		}

		private void RefreshData()
		{
			try
			{
				this.CursorBusy();

				// The by-day flag goes both to the query and to RefreshGrid, so the returned data
				// and the grid's handling of it follow the same mode. The filter values are read
				// at the moment of the call.
				this.transactionEnquriyGrid1.RefreshGrid(
					TransactionEnquriyManager.Select(
						this.transactionFilterControl1.SelectedShopID,
						this.transactionFilterControl1.DateFrom,
						this.transactionFilterControl1.DateTo,
						this.transactionFilterControl1.TransactionType,
						this._showDetailed.Checked),
						this._showDetailed.Checked
                    );
			}
			catch(Exception ex)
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
			// Only the components container is disposed here, and only when disposing is true.
			// base.Dispose then runs in every case.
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
            this.transactionEnquriyGrid1 = new Obtaza.PrideLia.Retail.UI.Grids.TransactionEnquriyGrid();
            this.groupByRow1 = new Xceed.Grid.GroupByRow();
            this.columnManagerRow1 = new Xceed.Grid.ColumnManagerRow();
            this.dataRowTemplate1 = new Xceed.Grid.DataRow();
            this.transactionFilterControl1 = new Obtaza.PrideLia.Retail.UI.Controls.TransactionFilterControl();
            ((System.ComponentModel.ISupportInitialize)(this.mainContainerPanel)).BeginInit();
            this.mainContainerPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.transactionEnquriyGrid1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.columnManagerRow1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.dataRowTemplate1)).BeginInit();
            this.SuspendLayout();
            // 
            // mainContainerPanel
            // 
            this.mainContainerPanel.Controls.Add(this.transactionEnquriyGrid1);
            this.mainContainerPanel.Controls.Add(this.transactionFilterControl1);
            // 
            // transactionEnquriyGrid1
            // 
            this.transactionEnquriyGrid1.DataRowTemplate = this.dataRowTemplate1;
            this.transactionEnquriyGrid1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.transactionEnquriyGrid1.FixedHeaderRows.Add(this.groupByRow1);
            this.transactionEnquriyGrid1.FixedHeaderRows.Add(this.columnManagerRow1);
            this.transactionEnquriyGrid1.GroupByRowBaseColor = System.Drawing.Color.FromArgb(((int)(((byte)(99)))), ((int)(((byte)(177)))), ((int)(((byte)(177)))));
            this.transactionEnquriyGrid1.GroupByRowVisible = true;
            this.transactionEnquriyGrid1.InsertionRow = null;
            this.transactionEnquriyGrid1.IsReadOnly = true;
            this.transactionEnquriyGrid1.Location = new System.Drawing.Point(2, 41);
            this.transactionEnquriyGrid1.Name = "transactionEnquriyGrid1";
            this.transactionEnquriyGrid1.Size = new System.Drawing.Size(880, 544);
            this.transactionEnquriyGrid1.TabIndex = 0;
            // 
            // transactionFilterControl1
            // 
            this.transactionFilterControl1.BackColor = System.Drawing.Color.Transparent;
            this.transactionFilterControl1.Dock = System.Windows.Forms.DockStyle.Top;
            this.transactionFilterControl1.Location = new System.Drawing.Point(2, 2);
            this.transactionFilterControl1.Name = "transactionFilterControl1";
            this.transactionFilterControl1.Size = new System.Drawing.Size(880, 39);
            this.transactionFilterControl1.TabIndex = 1;
            this.transactionFilterControl1.TransactionTypeFilterVisible = true;
            // 
            // TransactionEnquiryForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(884, 662);
            this.Name = "TransactionEnquiryForm";
            this.Text = "TransactionEnquiryForm";
            ((System.ComponentModel.ISupportInitialize)(this.mainContainerPanel)).EndInit();
            this.mainContainerPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.transactionEnquriyGrid1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.columnManagerRow1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.dataRowTemplate1)).EndInit();
            this.ResumeLayout(false);

        }
        #endregion
	}
}
