/*
 * A lookup editor listing NLReport objects by name. Each DataBind path stores the collection in
 * _dataSource, so that selecting by ID can search it later.
 */
using System;
using Obtaza.PrideLia.COVelmeria.ObjectStore.BusinessObjects;
using DevExpress.XtraEditors.Popup;
using Obtaza.PrideLia.UI.LookUps;

namespace Obtaza.PrideLia.COVelmeria.Controls
{
    #region ReportLookUp

    internal class ReportLookUp : LookUpBase
    {
        #region Private members

        /// <summary>
        /// Stays null until a DataBind; SelectedReportID's setter then does nothing.
        /// </summary>
        private NLReports _dataSource = null;

        #endregion

        #region Public Properties

        /// <summary>
        /// The edit value is the NLReport object itself, not an ID.
        /// </summary>
        public NLReport SelectedReport
        {
            get
            {
                if (this.EditValue == null)
                {
                    return null;
                }

                return (NLReport)this.EditValue;
            }
            set
            {
                this.EditValue = value;
            }
        }

        /// <summary>
        /// The getter returns 0 when nothing is selected. The setter selects the first report with
        /// a matching ReportID and clears the selection when none matches.
        /// </summary>
        public int SelectedReportID
        {
            get
            {
                if (this.SelectedReport == null)
                {
                    return 0;
                }

                return this.SelectedReport.ReportID;
            }
            set 
            {
                if (_dataSource == null)
                {
                    return;
                }

                foreach (NLReport report in _dataSource)
                {
                    if (report.ReportID == value)
                    {
                        this.EditValue = report;
                        return;
                    }
                }

                this.EditValue = null;
            }
        }

        #endregion

        #region Public Methods

        public ReportLookUp()
        {

        }

        /// <summary>
        /// Only reports flagged as standard are loaded. If LoadMcStandards reports none, an
        /// exception explains how to set one, and nothing is bound.
        /// </summary>
        public void DataBindEvdeViaStandards(ReportTypeEnum reportType)
        {
            _dataSource = new NLReports();
            bool found = _dataSource.LoadMcStandards(reportType);

            if (!found)
            {
                throw new Exception(String.Format(
                    "There are no P&L Reports set as EvdeVia's standard!{0}{0}Run the P&L Report Settings and either create a standard EvdeVia's P&L report or set an existing report as EvdeVia's standard report.",
                    Environment.NewLine));
            }

            this.DataBind(_dataSource);
        }

        public void DataBind(ReportTypeEnum reportType)
        {
            this.DataBind(reportType, false);
        }

        /// <summary>
        /// With addEmpty, a new NLReport is inserted at index 0 so the list starts with a blank
        /// choice.
        /// </summary>
        public void DataBind(ReportTypeEnum reportType, bool addEmpty)
        {
            _dataSource = new NLReports();
            _dataSource.Load(reportType);

            if (addEmpty)
            {
                _dataSource.Insert(0, new NLReport());
            }

            this.DataBind(_dataSource);
        }

        /// <summary>
        /// Every other DataBind overload ends here, which is why _dataSource is always set here
        /// too.
        /// </summary>
        public void DataBind(NLReports reports)
        {
            _dataSource = reports;
            Properties.DisplayMember = "Name";
            base.DataBind(reports);
        }

        /// <summary>
        /// Only the Name column is shown. Any failure while setting up columns is swallowed so the
        /// popup still opens.
        /// </summary>
        protected override PopupBaseForm CreatePopupForm()
        {
            PopupBaseForm r = base.CreatePopupForm();
            try
            {
                this.HideAllColumns();
                this.ShowColumn("Name", "Name", 500);
            }
            catch (Exception)
            {
                // Ignore
            }

            return r;
        }

        #endregion
    }

    #endregion
}
