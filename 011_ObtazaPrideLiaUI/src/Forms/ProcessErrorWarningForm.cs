/*
 * Shows process errors and warnings in two read-only grids, one above the other in a horizontal
 * split container, each under a titled header with an icon. After construction, the caller calls
 * InitializeForm, which sets both titles, prepares and fills both grids, and hides the toolbar.
 */
#region Using

using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Obtaza.PrideLia.Resources;
using Obtaza.PrideLia.UI.Controls;
using Xceed.Grid;

#endregion

namespace Obtaza.PrideLia.UI.Forms
{
	public class ProcessErrorWarningForm : ContentFormBase
	{
		#region Constructors

		public ProcessErrorWarningForm()
		{
			InitializeComponent();
		}

		#endregion

		#region Public Methods

		public void InitializeForm(string formTitle, ProcessErrors errors)
		{
			// Passes a newly created ProcessWarnings; if its Count is zero, the warnings pane is
			// collapsed.
			InitializeForm(formTitle, errors, new ProcessWarnings());
		}

		public void InitializeForm(string formTitle, ProcessErrors errors, ProcessWarnings warnings)
		{
			InitializeForm(formTitle);

			errorTitlePanel.Title = string.Format("{0} - Errors", formTitle);
			errorTitlePanel.TitleImage = Icons.Symbol_Error.ToBitmap();

			warningTitlePanel.Title = string.Format("{0} - Warnings", formTitle);
			warningTitlePanel.TitleImage = Icons.Symbol_Exclamation.ToBitmap();

			// Each grid is initialized before RefreshGrid loads its data.
			importErrorGrid1.InitializeGrid();
			importWarningGrid1.InitializeGrid();

			importErrorGrid1.RefreshGrid(errors);
			importWarningGrid1.RefreshGrid(warnings);

			// Each pane is collapsed when its list is empty. A SplitContainer cannot collapse both
			// panes, so when both lists are empty the second assignment wins and the error pane
			// stays visible.
			splitContainer1.Panel1Collapsed = errors.Count == 0;
			splitContainer1.Panel2Collapsed = warnings.Count == 0;

			toolBar.Visible = false;

			// Runs after the refresh so neither grid opens with rows selected.
			importErrorGrid1.SelectedRows.Clear();
			importWarningGrid1.SelectedRows.Clear();
		}

		#endregion

		#region Overrides

		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null))
			{
				components.Dispose();
			}

			base.Dispose(disposing);
		}

		#endregion

		#region InitializeComponent
		private void InitializeComponent()
		{
			this.splitContainer1 = new System.Windows.Forms.SplitContainer();
			this.errorTitlePanel = new Obtaza.PrideLia.UI.Controls.TitlePanel();
			this.warningTitlePanel = new Obtaza.PrideLia.UI.Controls.TitlePanel();
			this.importErrorGrid1 = new Obtaza.PrideLia.UI.Grids.ImportErrorGrid();
			this.dataRowTemplate1 = new Xceed.Grid.DataRow();
			this.groupByRow1 = new Xceed.Grid.GroupByRow();
			this.columnManagerRow1 = new Xceed.Grid.ColumnManagerRow();
			this.importWarningGrid1 = new Obtaza.PrideLia.UI.Grids.ImportWarningGrid();
			this.groupByRow2 = new Xceed.Grid.GroupByRow();
			this.columnManagerRow2 = new Xceed.Grid.ColumnManagerRow();
			this.dataRowTemplate2 = new Xceed.Grid.DataRow();
			((System.ComponentModel.ISupportInitialize)(this.mainContainerPanel)).BeginInit();
			this.mainContainerPanel.SuspendLayout();
			this.splitContainer1.Panel1.SuspendLayout();
			this.splitContainer1.Panel2.SuspendLayout();
			this.splitContainer1.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.importErrorGrid1)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.dataRowTemplate1)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.columnManagerRow1)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.importWarningGrid1)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.columnManagerRow2)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.dataRowTemplate2)).BeginInit();
			this.SuspendLayout();
			// 
			// mainContainerPanel
			// 
			this.mainContainerPanel.Controls.Add(this.splitContainer1);
			// 
			// splitContainer1
			// 
			this.splitContainer1.Dock = System.Windows.Forms.DockStyle.Fill;
			this.splitContainer1.Location = new System.Drawing.Point(2, 2);
			this.splitContainer1.Name = "splitContainer1";
			this.splitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal;
			// 
			// splitContainer1.Panel1
			// 
			this.splitContainer1.Panel1.Controls.Add(this.importErrorGrid1);
			this.splitContainer1.Panel1.Controls.Add(this.errorTitlePanel);
			// 
			// splitContainer1.Panel2
			// 
			this.splitContainer1.Panel2.Controls.Add(this.importWarningGrid1);
			this.splitContainer1.Panel2.Controls.Add(this.warningTitlePanel);
			this.splitContainer1.Size = new System.Drawing.Size(880, 583);
			this.splitContainer1.SplitterDistance = 286;
			this.splitContainer1.TabIndex = 0;
			// 
			// errorTitlePanel
			// 
			this.errorTitlePanel.Dock = System.Windows.Forms.DockStyle.Top;
			this.errorTitlePanel.Location = new System.Drawing.Point(0, 0);
			this.errorTitlePanel.Name = "errorTitlePanel";
			this.errorTitlePanel.Size = new System.Drawing.Size(880, 36);
			this.errorTitlePanel.SubTitle = "";
			this.errorTitlePanel.TabIndex = 0;
			this.errorTitlePanel.Title = "Import Errors";
			this.errorTitlePanel.TitleImage = null;
			// 
			// warningTitlePanel
			// 
			this.warningTitlePanel.Dock = System.Windows.Forms.DockStyle.Top;
			this.warningTitlePanel.Location = new System.Drawing.Point(0, 0);
			this.warningTitlePanel.Name = "warningTitlePanel";
			this.warningTitlePanel.Size = new System.Drawing.Size(880, 36);
			this.warningTitlePanel.SubTitle = "";
			this.warningTitlePanel.TabIndex = 1;
			this.warningTitlePanel.Title = "Import Warnings";
			this.warningTitlePanel.TitleImage = null;
			// 
			// importErrorGrid1
			// 
			this.importErrorGrid1.DataRowTemplate = this.dataRowTemplate1;
			this.importErrorGrid1.Dock = System.Windows.Forms.DockStyle.Fill;
			this.importErrorGrid1.FixedHeaderRows.Add(this.groupByRow1);
			this.importErrorGrid1.FixedHeaderRows.Add(this.columnManagerRow1);
			this.importErrorGrid1.InsertionRow = null;
			this.importErrorGrid1.IsReadOnly = true;
			this.importErrorGrid1.Location = new System.Drawing.Point(0, 36);
			this.importErrorGrid1.Name = "importErrorGrid1";
			this.importErrorGrid1.Size = new System.Drawing.Size(880, 250);
			this.importErrorGrid1.TabIndex = 1;
			this.groupByRow1.Visible = false;
			// 
			// importWarningGrid1
			// 
			this.importWarningGrid1.DataRowTemplate = this.dataRowTemplate2;
			this.importWarningGrid1.Dock = System.Windows.Forms.DockStyle.Fill;
			this.importWarningGrid1.FixedHeaderRows.Add(this.groupByRow2);
			this.importWarningGrid1.FixedHeaderRows.Add(this.columnManagerRow2);
			this.importWarningGrid1.InsertionRow = null;
			this.importWarningGrid1.IsReadOnly = true;
			this.importWarningGrid1.Location = new System.Drawing.Point(0, 36);
			this.importWarningGrid1.Name = "importWarningGrid1";
			this.importWarningGrid1.Size = new System.Drawing.Size(880, 257);
			this.importWarningGrid1.TabIndex = 2;
			this.groupByRow2.Visible = false;
			// 
			// ProcessErrorWarningForm
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.ClientSize = new System.Drawing.Size(884, 662);
			this.Name = "ImportErrorWarningForm";
			this.Text = "ImportErrorWarningForm";
			((System.ComponentModel.ISupportInitialize)(this.mainContainerPanel)).EndInit();
			this.mainContainerPanel.ResumeLayout(false);
			this.splitContainer1.Panel1.ResumeLayout(false);
			this.splitContainer1.Panel2.ResumeLayout(false);
			this.splitContainer1.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.importErrorGrid1)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.dataRowTemplate1)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.columnManagerRow1)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.importWarningGrid1)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.columnManagerRow2)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.dataRowTemplate2)).EndInit();
			this.ResumeLayout(false);

		}
		#endregion

		#region Fields
		private IContainer components;
		private SplitContainer splitContainer1;
		private Controls.TitlePanel errorTitlePanel;
		private Controls.TitlePanel warningTitlePanel;
		private Grids.ImportErrorGrid importErrorGrid1;
		private Xceed.Grid.DataRow dataRowTemplate1;
		private Xceed.Grid.GroupByRow groupByRow1;
		private Xceed.Grid.ColumnManagerRow columnManagerRow1;
		private Grids.ImportWarningGrid importWarningGrid1;
		private Xceed.Grid.DataRow dataRowTemplate2;
		private Xceed.Grid.GroupByRow groupByRow2;
		private Xceed.Grid.ColumnManagerRow columnManagerRow2;
		#endregion
	}
}
