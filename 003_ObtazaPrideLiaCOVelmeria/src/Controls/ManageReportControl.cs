using System;
using System.Data;
using System.Windows.Forms;
using Obtaza.PrideLia.COVelmeria.Grids;
using Obtaza.Data.Core;
using Obtaza.PrideLia.COVelmeria.ObjectStore.BusinessObjects;


namespace Obtaza.PrideLia.COVelmeria.Controls
{
    /// <summary>
    /// Main control that manages the display of a P and L or Balance Sheet 
    /// report and its detail info in the groups, group item, range and columns
    /// </summary>
    public partial class ManageReportControl : Obtaza.PrideLia.UI.Controls.UserControlBase
    {
        //if this is a MC Standard report, the report should be displayed in readonly mode..
        //but we still need a theReport object to fill the various grids

        /// <summary>
        /// Report to be managed; The report passed when initializing the control
        /// </summary>
        NLReport _theReport;

        /// <summary>
        /// Indicates if the report is a P and L or Balance Sheet
        /// </summary>
        ReportTypeEnum _reportType;


        /// <summary>
        /// Class constructor
        /// </summary>
        public ManageReportControl()
        {
            InitializeComponent();
        }


        /// <summary>
        /// Public method for initializing the control on open for an existing report
        /// </summary>
        public void InitializeControl(NLReport report)
        {
            //call the main initialization routine
            this.InitializeControl(report, report.ReportType);
        }

        /// <summary>
        /// Public method for initializing the control on for a new report
        /// </summary>
        public void InitializeControl(ReportTypeEnum reportType)
        {
            //call the main initialization routine
            this.InitializeControl(null, reportType);
        }

        /// <summary>
        /// Method used to initialize the control 
        /// </summary>
        private void InitializeControl(NLReport report, ReportTypeEnum reportType)
        {
            //*********************************
            //set up
            //*********************************
            //store the reports that were passed
            _theReport = report;
            _reportType = reportType;

            //clear handlers
            this.reportLookUp1.EditValueChanged -= new EventHandler(reportLookUp1_EditValueChanged);
            // Handlers are detached first so that calling InitializeControl again does not attach
            // them twice. Removing a handler that is not attached does nothing, so this is also
            // harmless on the first call.
            this.reportGroupGrid1.AddingDataRow -= new Xceed.Grid.AddingDataRowEventHandler(reportGroupGrid1_AddingDataRow);
            this.reportGroupItemGrid1.AddingDataRow -= new Xceed.Grid.AddingDataRowEventHandler(reportGroupItemGrid1_AddingDataRow);
            this.reportGroupGrid1.CurrentRowChanged -= new EventHandler(reportGroupGrid1_CurrentRowChanged);
            this.reportGroupItemGrid1.CurrentRowChanged -= new EventHandler(reportGroupItemGrid1_CurrentRowChanged);

            //images
            this.toolReportCoumnDelete.Image = Obtaza.PrideLia.COVelmeria.Properties.Resources.Symbol_Delete.ToBitmap();
            this.toolReportGroupDelete.Image = Obtaza.PrideLia.COVelmeria.Properties.Resources.Symbol_Delete.ToBitmap();
            this.toolReportGroupItemDelete.Image = Obtaza.PrideLia.COVelmeria.Properties.Resources.Symbol_Delete.ToBitmap();
            this.toolReportGroupItemRangeDelete.Image = Obtaza.PrideLia.COVelmeria.Properties.Resources.Symbol_Delete.ToBitmap();
            this.acsMessagePanel1.TitleImage = Obtaza.PrideLia.COVelmeria.Properties.Resources.Icon_Invoice.ToBitmap();

            //*********************************
            //  Initialize the grids
            //*********************************
            reportGroupGrid1.InitializeGrid(_reportType);
            reportGroupItemGrid1.InitializeGrid(_reportType);
            reportGroupItemRangeGrid1.InitializeGrid(_reportType);
            reportColumnGrid1.InitializeGrid();

            //hide the link to pl report panel.
            linkedPLReportPanel.Visible = false;     //only becomes visible for balance sheets
            this.splitContainer2.Panel2Collapsed = false;

            //configure the panels/buttons according to the report type
            if (_reportType == ReportTypeEnum.BalanceSheet)
            {
                //hide the display of the columns
                this.splitContainer2.Panel2Collapsed = true;

                // A new balance sheet has no report object to hold PLReportID, so the lookup is
                // neither bound nor shown until the report exists.
                if (_theReport != null)
                {
                    //only on existing reports do we do this!

                    //fill in and show the profit and loss report lookup list
                    this.reportLookUp1.DataBind(ReportTypeEnum.ProfitAndLoss, true);
                    // Even for an existing balance sheet, the panel stays hidden unless the report
                    // module is enabled.
                    linkedPLReportPanel.Visible = ComponentManager.ReportModuleEnabled;

                    //fill in the selected report
                    this.reportLookUp1.SelectedReportID = _theReport.PLReportID;
                }

            }

            //add grid handlers
            this.reportGroupGrid1.CurrentRowChanged += new EventHandler(reportGroupGrid1_CurrentRowChanged);
            this.reportGroupItemGrid1.CurrentRowChanged += new EventHandler(reportGroupItemGrid1_CurrentRowChanged);

            //******************************
            //Fill in the report itself
            //******************************
            if (report == null) //new report.
            {
                //********************
                acsMessagePanel1.Title = "<No report selected>";
                acsMessagePanel1.SubTitle = string.Empty;
                // With no report loaded, all three editing panels are disabled. The delete
                // handlers rely on this for a non-null _theReport.
                this.reportGroupControl.Enabled = false;
                this.reportGroupItemControl.Enabled = false;
                this.reportColumnsControl.Enabled = false;
            }
            else
            {
                //********************
                //for an existing report
                acsMessagePanel1.Title = report.Name;
                // Standard reports keep the name but are flagged in the title, since only nominal
                // edits are allowed on them.
                if (report.IsMcStandard)
                    acsMessagePanel1.Title = string.Format("{0} - [ONLY NOMINAL EDIT]", report.Name);

                this.reportGroupControl.Enabled = true;
                this.reportGroupItemControl.Enabled = true;
                this.reportColumnsControl.Enabled = true;

                //update the display of the grids
                reportGroupGrid1.RefreshGrid(report.Groups);
                reportColumnGrid1.RefershGrid(report.Columns);


                //set reports to read-only and disable the delete for mc standard reports
                reportGroupGrid1.SetReadOnly(report.IsMcStandard);
                toolReportGroupDelete.Enabled = !report.IsMcStandard;
                reportGroupItemGrid1.SetReadOnly(report.IsMcStandard);
                toolReportGroupItemDelete.Enabled = !report.IsMcStandard;
                reportColumnGrid1.SetReadOnly(report.IsMcStandard);
                toolReportCoumnDelete.Enabled = !report.IsMcStandard;
            }

            //handlers
            this.reportLookUp1.EditValueChanged += new EventHandler(reportLookUp1_EditValueChanged);
            // AddingDataRow is attached last, after the grids have been filled from the report.
            this.reportGroupGrid1.AddingDataRow += new Xceed.Grid.AddingDataRowEventHandler(reportGroupGrid1_AddingDataRow);
            this.reportGroupItemGrid1.AddingDataRow += new Xceed.Grid.AddingDataRowEventHandler(reportGroupItemGrid1_AddingDataRow);

        }

        #region Control Event

        void reportLookUp1_EditValueChanged(object sender, EventArgs e)
        {
            try
            {
                base.CursorBusy();

                // Null means the control was opened for a new report, so there is nothing to store
                // the selection in.
                if (_theReport != null)
                {
                    //store the profit and loss report in the balance sheet report
                    _theReport.PLReportID = reportLookUp1.SelectedReportID;
                }
            }
            catch (Exception ex)
            {
                // Errors are passed to the base handler, and the finally block always restores the
                // cursor, including on an early return.
                base.HandleError(ex);
            }
            finally
            { base.CursorDefault(); }
        }

        void reportGroupGrid1_AddingDataRow(object sender, Xceed.Grid.AddingDataRowEventArgs e)
        {
            try
            {
                base.CursorBusy();

                //no matter what the grid this is, this is the
                //reference to the parent report object we must store
                NLReportGroup group = (NLReportGroup)e.DataRow.SourceObject;
                // For a new report this is null, but the group panel is disabled then, so rows
                // cannot be added.
                group.ParentReport = _theReport;
            }
            catch (Exception ex)
            {
                base.HandleError(ex);
            }
            finally
            { base.CursorDefault(); }
        }

        void reportGroupItemGrid1_AddingDataRow(object sender, Xceed.Grid.AddingDataRowEventArgs e)
        {
            try
            {
                base.CursorBusy();

                //no matter what the grid this is, this is the
                //reference to the parent report object we must store
                NLReportGroupItem item = (NLReportGroupItem)e.DataRow.SourceObject;
                // A new item is parented to whichever group is selected in the group grid at the
                // moment it is added, not to a fixed group.
                item.ParentGroup = this.reportGroupGrid1.CurrentNLReportGroup;
            }
            catch (Exception ex)
            {
                base.HandleError(ex);
            }
            finally
            { base.CursorDefault(); }
        }

        void reportGroupGrid1_CurrentRowChanged(object sender, EventArgs e)
        {
            try
            {
                base.CursorBusy();

                //respond by redisplaying the items that belong to the current group
                reportGroupItemGrid1.RefreshGrid(this.reportGroupGrid1.CurrentNLReportGroup);
            }
            catch (Exception ex)
            {
                base.HandleError(ex);
            }
            finally
            { base.CursorDefault(); }
        }

        void reportGroupItemGrid1_CurrentRowChanged(object sender, EventArgs e)
        {
            try
            {
                base.CursorBusy();

                //respond by redisplaying the ranges that belong to the current report group
                //and report group item
                reportGroupItemRangeGrid1.RefreshGrid(this.reportGroupItemGrid1.CurrentNLReportGroupItem);
            }
            catch (Exception ex)
            {
                base.HandleError(ex);
            }
            finally
            { base.CursorDefault(); }
        }


        private void toolReportGroupItemDelete_Click(object sender, EventArgs e)
        {
            try
            {
                base.CursorBusy();

                // Both a group and an item must be selected. The item is removed through the
                // selected group, so the item grid must be showing that group's items.
                if (reportGroupGrid1.CurrentNLReportGroup == null)
                    return;

                if (reportGroupItemGrid1.CurrentNLReportGroupItem == null)
                    return;

                reportGroupGrid1.CurrentNLReportGroup.RemoveItem(reportGroupItemGrid1.CurrentNLReportGroupItem);
            }
            catch (Exception ex)
            {
                base.HandleError(ex);
            }
            finally
            { base.CursorDefault(); }
        }

        private void toolReportGroupItemRangeDelete_Click(object sender, EventArgs e)
        {
            try
            {
                base.CursorBusy();

                // The range is removed through the selected item. All three selections are
                // checked, and a missing one returns without a message.
                if (reportGroupGrid1.CurrentNLReportGroup == null)
                    return;

                if (reportGroupItemGrid1.CurrentNLReportGroupItem == null)
                    return;

                if (reportGroupItemRangeGrid1.CurrentNLReportGroupItemRange == null)
                    return;

                reportGroupItemGrid1.CurrentNLReportGroupItem.RemoveRange(reportGroupItemRangeGrid1.CurrentNLReportGroupItemRange);
            }
            catch (Exception ex)
            {
                base.HandleError(ex);
            }
            finally
            { base.CursorDefault(); }
        }

        private void toolReportCoumnDelete_Click(object sender, EventArgs e)
        {
            try
            {
                base.CursorBusy();

                if (reportColumnGrid1.CurrentNLReportColumn == null)
                    return;

                // The column toolbar sits inside reportColumnsControl, which is disabled when no
                // report is loaded. Whenever this button can be clicked, _theReport is set.
                _theReport.RemoveColumn(reportColumnGrid1.CurrentNLReportColumn);
            }
            catch (Exception ex)
            {
                base.HandleError(ex);
            }
            finally
            { base.CursorDefault(); }
        }

        private void toolReportGroupDelete_Click(object sender, EventArgs e)
        {
            try
            {
                base.CursorBusy();

                if (reportGroupGrid1.CurrentNLReportGroup == null)
                    return;

                // As with columns, the group panel is disabled when no report is loaded, so
                // _theReport is set whenever this runs.
                _theReport.RemoveGroup(reportGroupGrid1.CurrentNLReportGroup);
            }
            catch (Exception ex)
            {
                base.HandleError(ex);
            }
            finally
            { base.CursorDefault(); }
        }

        #endregion

    }
}
