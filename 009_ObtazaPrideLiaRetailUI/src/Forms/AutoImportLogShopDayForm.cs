/*
 * Shows the per-day log entries of one shop's automated sales import run in a read-only grid. The
 * caller constructs the form and then calls InitializeForm with the shop log before showing it.
 * InitializeForm rejects a log with no day entries, sizes the window large, puts the shop's
 * description and icon in the toolbar coloured by run status, adds an export button for the grid
 * and loads the day entries. AutoImportLogShopForm opens it as a modal dialog when a shop row is
 * double-clicked.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

using Xceed.Grid;
using static SageL50Shell.Core.Component;

using Obtaza.PrideLia.UI;
using Obtaza.PrideLia.Retail.BusinessObjects;
using Obtaza.PrideLia.UI.Forms;

namespace Obtaza.PrideLia.Retail.UI.Forms
{
    public class AutoImportLogShopDayForm : Obtaza.PrideLia.UI.Forms.ContentFormBase
    {
        #region Constructors
        public AutoImportLogShopDayForm() : base()
        {
            InitializeComponent();
        }
        #endregion

        #region Methods

        /// <summary>
        /// Must run before the form is shown, because the grid is only set up and filled here.
        /// </summary>
        public void InitializeForm(Obtaza.PrideLia.Retail.BusinessObjects.RCAutoImportLogShop logShop)
        {
            // Is there any Log to display information for ...
            if (logShop.LogShopDays.Count == 0)
            {
                // The exception leaves the form unfilled; AutoImportLogShopForm's double-click
                // handler catches it and passes it to HandleError, so no dialog opens for a shop
                // with no day entries.
                throw (new Exception("There are no additional log information for this shop run!"));
            }

            this.Text = "Automated Sales Import Report (Shop Errors)";

            // Large here, while the parent shop list uses Medium, so the drill-down opens bigger
            // than the form that launched it.
            this.Size = Obtaza.PrideLia.UI.ComponentManager.GetScreenSize(Obtaza.PrideLia.UI.ComponentManager.ScreenSizeEnum.Large);

            ToolStripLabel description = this.toolBar.AddLabel(System.Windows.Forms.ToolStripItemAlignment.Left, System.Windows.Forms.ToolStripItemDisplayStyle.ImageAndText, logShop.Description, string.Empty, logShop.Icon);
            description.Font = new Font(description.Font.FontFamily, 11, FontStyle.Bold);
            // Only Success shows teal; every other status value shows red.
            if (logShop.Status == Obtaza.PrideLia.Retail.DTS.AutoImportLogStatusEnum.Success)
            {
                description.ForeColor = Color.Teal;
            } 
            else
            {
                description.ForeColor = Color.Red;
            }

            // Add buttons to toolbar
            this.toolBar.AddGridExtensionButton(this.rcAutoImportLogShopDayGrid1, Retail.ComponentManager.ParameterInfo.ExportPath, "AutomatedImportShopReport");

            // The grid is set up before RefreshGrid loads rows into it.
            this.rcAutoImportLogShopDayGrid1.InitializeGrid();

            this.rcAutoImportLogShopDayGrid1.RefreshGrid(logShop.LogShopDays); 
        }

        #endregion

        #region Disposing

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            // components stays null in this form because InitializeComponent never creates a
            // container, so only base disposal runs.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #endregion
        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.rcAutoImportLogShopDayGrid1 = new Obtaza.PrideLia.Retail.UI.Grids.AutoImportLogShopDayGrid();
            this.dataRowTemplate1 = new Xceed.Grid.DataRow();
            this.groupByRow1 = new Xceed.Grid.GroupByRow();
            this.columnManagerRow1 = new Xceed.Grid.ColumnManagerRow();
            ((System.ComponentModel.ISupportInitialize)(this.mainContainerPanel)).BeginInit();
            this.mainContainerPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.rcAutoImportLogShopDayGrid1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.dataRowTemplate1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.columnManagerRow1)).BeginInit();
            this.SuspendLayout();
            // 
            // mainContainerPanel
            // 
            this.mainContainerPanel.Controls.Add(this.rcAutoImportLogShopDayGrid1);
            // 
            // rcAutoImportLogShopDayGrid1
            // 
            this.rcAutoImportLogShopDayGrid1.DataRowTemplate = this.dataRowTemplate1;
            this.rcAutoImportLogShopDayGrid1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.rcAutoImportLogShopDayGrid1.FixedHeaderRows.Add(this.groupByRow1);
            this.rcAutoImportLogShopDayGrid1.FixedHeaderRows.Add(this.columnManagerRow1);
            this.rcAutoImportLogShopDayGrid1.GroupByRowBaseColor = System.Drawing.Color.FromArgb(((int)(((byte)(99)))), ((int)(((byte)(177)))), ((int)(((byte)(177)))));
            this.rcAutoImportLogShopDayGrid1.GroupByRowVisible = true;
            this.rcAutoImportLogShopDayGrid1.InsertionRow = null;
            this.rcAutoImportLogShopDayGrid1.IsReadOnly = true;
            this.rcAutoImportLogShopDayGrid1.Location = new System.Drawing.Point(2, 2);
            this.rcAutoImportLogShopDayGrid1.Name = "rcAutoImportLogShopDayGrid1";
            this.rcAutoImportLogShopDayGrid1.Size = new System.Drawing.Size(880, 583);
            this.rcAutoImportLogShopDayGrid1.TabIndex = 1;
            // 
            // AutoImportLogShopDayForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(884, 662);
            this.Name = "AutoImportLogShopDayForm";
            this.Text = "RCAutoImportLogShopDayForm";
            ((System.ComponentModel.ISupportInitialize)(this.mainContainerPanel)).EndInit();
            this.mainContainerPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.rcAutoImportLogShopDayGrid1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.dataRowTemplate1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.columnManagerRow1)).EndInit();
            this.ResumeLayout(false);

        }
        #endregion

        #region Store Items declarations
        /// <summary>
        /// Never assigned here, so the null check in Dispose skips it.
        /// </summary>
        System.ComponentModel.IContainer components = null;
        private Obtaza.PrideLia.Retail.UI.Grids.AutoImportLogShopDayGrid rcAutoImportLogShopDayGrid1;
        private Xceed.Grid.DataRow dataRowTemplate1;
        private Xceed.Grid.GroupByRow groupByRow1;
        private Xceed.Grid.ColumnManagerRow columnManagerRow1;
        #endregion

    }
}
