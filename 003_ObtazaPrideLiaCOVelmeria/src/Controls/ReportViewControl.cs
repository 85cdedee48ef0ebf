/*
 * Shows one built report in a read-only grid under a toolbar. InitializeControl stores the
 * criteria and builds a RunTimeReport through ReportService, and RefreshControl must come after it
 * because it binds the grid to that report's data and hooks double-click drill-down. The toolbar
 * button opens the data source viewer for the whole report; a double-click opens the same form
 * narrowed to the clicked row's group item and column. The host's export reads TheGrid and
 * TheReportCriteria.
 */
using System;
using System.Collections.Generic;
using Obtaza.PrideLia.UI.Controls;
using System.Windows.Forms;
using Obtaza.Data.Core;
using Obtaza.PrideLia.UI.Grids;
using System.Drawing;
using System.Data;
using Obtaza.PrideLia.UI.Forms;
using Xceed.Grid;
using Obtaza.Windows.Forms.XGrid;
using Obtaza.PrideLia.COVelmeria.Forms;
using Obtaza.PrideLia.COVelmeria.ObjectStore.BusinessObjects;
using Obtaza.PrideLia.COVelmeria.Grids;
using Obtaza.CodeBase;


namespace Obtaza.PrideLia.COVelmeria.Controls
{
    #region ReportViewControl

    public class ReportViewControl : UserControlBase
    {
        #region Private Members

        /// <summary>
        /// Both fields stay null until InitializeControl runs.
        /// </summary>
        private RunTimeReport _theReport;
        private ReportCriteria _reportCriteria;

        #endregion

        #region Event Handlers

        /// <summary>
        /// The cursor is reset in finally, so it returns to normal even when the form fails.
        /// </summary>
        private void toolViewDataSource_Click(object sender, EventArgs e)
        {
            try
            {
                this.CursorBusy();

                ReportDataSourceViewForm form = new ReportDataSourceViewForm();
                form.InitializeForm(_theReport, _reportCriteria.IsDepartmental);
                form.ShowDialog();
            }
            catch (Exception error)
            {
                this.HandleError(error);
            }
            finally
            {
                this.CursorDefault();
            }
        }

        /// <summary>
        /// Drill-down only goes ahead for a data row whose SourceObject is an NLReportGroupItem and
        /// whose grid column matches a report column title. Each failed check quietly returns.
        /// </summary>
        private void OpenSelectedDetails(object sender, EventArgs e)
        {
            try
            {
                this.CursorBusy();

                if (!reportGrid1.IsCurrentRowDataRow())
                {
                    return;
                }

                // This assumes each grid row wraps a DataRowView from a table that has a
                // "SourceObject" column.
                Object selectedObj = ((DataRowView)reportGrid1.CurrentDataRow.SourceObject).Row["SourceObject"];
                if (selectedObj == null)
                {
                    return;
                }

                // The exact type comparison excludes subclasses of NLReportGroupItem.
                if (selectedObj.GetType() != typeof(NLReportGroupItem))
                {
                    return;
                }

                if (reportGrid1.CurrentColumn == null)
                {
                    return;
                }

                string columnTitle = reportGrid1.CurrentColumn.FieldName;
                NLReportColumn selectedReportColumn = null;

                // Columns are matched by title to the grid FieldName, so if two columns share a
                // title, the first one wins.
                foreach (NLReportColumn col in this._theReport.NLReport.Columns)
                {
                    if (col.Title == columnTitle)
                    {
                        selectedReportColumn = col;
                        break;
                    }
                }

                if (selectedReportColumn == null)
                {
                    return;
                }

                if (selectedReportColumn.PeriodType == PeriodTypeEnumX.YearToDateCalc)
                {
                    // The exception is caught below and shown through HandleError.
                    throw new Exception("no drill down available for this column type [YearToDateCalc}!");
                }
                
                ReportDataSourceViewForm form = new ReportDataSourceViewForm();
                form.InitializeForm(_theReport, _reportCriteria.IsDepartmental, 
                    (NLReportGroupItem)selectedObj,
                    selectedReportColumn, _reportCriteria);
                form.ShowDialog();
            }
            catch (Exception error)
            {
                this.HandleError(error);
            }
            finally
            {
                this.CursorDefault();
            }
        }

        #endregion

        #region Public Properties

        public RunTimeReport TheReport
        {
            get
            {
                return _theReport;
            }
        }

        public ReportCriteria TheReportCriteria
        {
            get
            {
                return _reportCriteria;
            }
        }

        
        /// <summary>
        /// ReportBookControl's export passes this grid to the Excel exporter.
        /// </summary>
        public Obtaza.PrideLia.UI.Grids.XGridBase TheGrid
        {
            get
            {
                return this.reportGrid1;
            }
        }

        #endregion

        #region Public Methods

        public ReportViewControl()
        {
            InitializeComponent();
        }

        /// <summary>
        /// The criteria are stored before the build. The toolbar image from the resources replaces
        /// the one set by the designer.
        /// </summary>
        public void InitializeControl(ReportCriteria criteria)
        {
            _reportCriteria = criteria;
           
            _theReport = ReportService.BuildReport(criteria);

            this.toolViewDataSource.Image = Properties.Resources.StatusIcon_Database.ToBitmap();
            this.toolReportDetailsLabel.Text = criteria.CriteriaDescription;
        }

        /// <summary>
        /// This needs _theReport from InitializeControl and fails with a null reference if called
        /// first.
        /// </summary>
        public void RefreshControl()
        {
            this.reportGrid1.InitializeGrid(_theReport.ReportData, _reportCriteria);
            this.reportGrid1.SubscribeToCellDoubleClickEvent(
                new XGridControl.CellDoubleClickEventHandler(OpenSelectedDetails));
        }

        #endregion

        #region Component Designer generated code

        private System.ComponentModel.IContainer components = null;
        internal System.Windows.Forms.ToolStrip ToolStrip1;
        internal System.Windows.Forms.ToolStripLabel toolReportDetailsLabel;
        /// <summary>
        /// The grid is read-only and fills the area below the 32-pixel toolbar.
        /// </summary>
        private Obtaza.PrideLia.COVelmeria.Grids.RunTimeReportGrid reportGrid1;
        private Xceed.Grid.DataRow dataRowTemplate1;
        private Xceed.Grid.GroupByRow groupByRow1;
        private Xceed.Grid.ColumnManagerRow columnManagerRow1;
        private System.Windows.Forms.ToolStripButton toolViewDataSource;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// The toolbar is added after the grid; WinForms docks the last-added control first, so the
        /// toolbar takes the top and the grid fills the rest.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ReportViewControl));
            this.ToolStrip1 = new System.Windows.Forms.ToolStrip();
            this.toolReportDetailsLabel = new System.Windows.Forms.ToolStripLabel();
            this.reportGrid1 = new Obtaza.PrideLia.COVelmeria.Grids.RunTimeReportGrid();
            this.dataRowTemplate1 = new Xceed.Grid.DataRow();
            this.groupByRow1 = new Xceed.Grid.GroupByRow();
            this.columnManagerRow1 = new Xceed.Grid.ColumnManagerRow();
            this.toolViewDataSource = new System.Windows.Forms.ToolStripButton();
            this.ToolStrip1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.reportGrid1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.dataRowTemplate1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.columnManagerRow1)).BeginInit();
            this.SuspendLayout();
            // 
            // ToolStrip1
            // 
            this.ToolStrip1.AutoSize = false;
            this.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.ToolStrip1.ImageScalingSize = new System.Drawing.Size(24, 24);
            this.ToolStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolReportDetailsLabel,
            this.toolViewDataSource});
            this.ToolStrip1.Location = new System.Drawing.Point(0, 0);
            this.ToolStrip1.Name = "ToolStrip1";
            this.ToolStrip1.Padding = new System.Windows.Forms.Padding(3, 0, 3, 0);
            this.ToolStrip1.Size = new System.Drawing.Size(753, 32);
            this.ToolStrip1.TabIndex = 24;
            this.ToolStrip1.Text = "ToolStrip1";
            // 
            // toolReportDetailsLabel
            // 
            this.toolReportDetailsLabel.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.toolReportDetailsLabel.ForeColor = System.Drawing.Color.Teal;
            this.toolReportDetailsLabel.Name = "toolReportDetailsLabel";
            this.toolReportDetailsLabel.Size = new System.Drawing.Size(78, 29);
            this.toolReportDetailsLabel.Text = "Report Filter";
            this.toolReportDetailsLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // reportGrid1
            // 
            this.reportGrid1.DataRowTemplate = this.dataRowTemplate1;
            this.reportGrid1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.reportGrid1.FixedHeaderRows.Add(this.groupByRow1);
            this.reportGrid1.FixedHeaderRows.Add(this.columnManagerRow1);
            this.reportGrid1.InsertionRow = null;
            this.reportGrid1.IsReadOnly = true;
            this.reportGrid1.Location = new System.Drawing.Point(0, 32);
            this.reportGrid1.Name = "reportGrid1";
            this.reportGrid1.Size = new System.Drawing.Size(753, 522);
            this.reportGrid1.TabIndex = 25;
            // 
            // groupByRow1
            // 
            this.groupByRow1.Visible = false;
            // 
            // toolViewDataSource
            // 
            this.toolViewDataSource.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right;
            this.toolViewDataSource.Image = ((System.Drawing.Image)(resources.GetObject("toolViewDataSource.Image")));
            this.toolViewDataSource.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.toolViewDataSource.Name = "toolViewDataSource";
            this.toolViewDataSource.Size = new System.Drawing.Size(126, 29);
            this.toolViewDataSource.Text = "View Data Source";
            this.toolViewDataSource.Click += new System.EventHandler(this.toolViewDataSource_Click);
            // 
            // ReportViewControl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.reportGrid1);
            this.Controls.Add(this.ToolStrip1);
            this.Name = "ReportViewControl";
            this.Size = new System.Drawing.Size(753, 554);
            this.ToolStrip1.ResumeLayout(false);
            this.ToolStrip1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.reportGrid1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.dataRowTemplate1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.columnManagerRow1)).EndInit();
            this.ResumeLayout(false);
        }

        #endregion
    }

    #endregion
}
