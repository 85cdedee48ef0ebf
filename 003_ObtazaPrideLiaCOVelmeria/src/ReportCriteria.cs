using System;
using System.IO;
using Obtaza.PrideLia.COVelmeria.ObjectStore.BusinessObjects;

namespace Obtaza.PrideLia.COVelmeria
{
    #region ReportCriteria

    /// <summary>
    /// What one report run is asked for: the report layout, its starting period and the
    /// department (empty for all departments).
    /// </summary>
    public class ReportCriteria
    {
        #region Private Members

        private NLReport _nlReport;
        private int _startPeriod = 1;
        private string _department = string.Empty;
        private bool _showZeroValues;
        private bool _isEvdeViasMRIReport;

        #endregion

        #region Public Properties

        public NLReport NLReport
        {
            get { return _nlReport; }
            set { _nlReport = value; }
        }

        public int StartPeriod
        {
            get { return _startPeriod; }
            set { _startPeriod = value; }
        }

        /// <summary>
        /// Sage department reference; an empty string reports on all departments.
        /// </summary>
        public string Department
        {
            get { return _department; }
            set { _department = value ?? string.Empty; }
        }

        public bool ShowZeroValues
        {
            get { return _showZeroValues; }
            set { _showZeroValues = value; }
        }

        /// <summary>
        /// The standard report run: only data up to the end of the start period is read.
        /// </summary>
        public bool IsEvdeViasMRIReport
        {
            get { return _isEvdeViasMRIReport; }
            set { _isEvdeViasMRIReport = value; }
        }

        public bool IsDepartmental
        {
            get { return !string.IsNullOrEmpty(_department); }
        }

        public string DepartmentOrAll
        {
            get
            {
                if (!IsDepartmental) { return "All Departments"; }
                return SageService.SageDepartments.GetDepartmentName(_department);
            }
        }

        private string PeriodDescription
        {
            get { return SageService.Periods.GetPeriod(_startPeriod).PeriodStartDate.ToString("MMMM-yyyy"); }
        }

        public string CriteriaDescription
        {
            get { return string.Format("{0} - {1} - {2}", _nlReport.Name, PeriodDescription, DepartmentOrAll); }
        }

        public string CriteriaHeadingDescription
        {
            get { return string.Format("{0} - {1} - {2}", string.IsNullOrEmpty(_nlReport.Description) ? _nlReport.Name : _nlReport.Description, PeriodDescription, DepartmentOrAll); }
        }

        /// <summary>
        /// Report name and period, without the characters a file name cannot hold.
        /// </summary>
        public string ExcelFileNameBase
        {
            get
            {
                string name = string.Format("{0}_{1}", _nlReport.Name, PeriodDescription);
                foreach (char c in Path.GetInvalidFileNameChars())
                {
                    name = name.Replace(c, '_');
                }
                return name.Replace(' ', '_');
            }
        }

        #endregion

        #region Public Methods

        public string GetExcelSheetName()
        {
            return _nlReport.Name;
        }

        public string GetExcelSheetNameShop()
        {
            if (!IsDepartmental) { return DepartmentOrAll; }
            // The shop of the department, else the Sage department's own name.
            string name = ComponentManager.GetShopNameByDepartment(_department);
            if (name == "UNKNOWN") { name = SageService.SageDepartments.Find(d => d.Reference == _department).Name; }
            return name;
        }

        /// <summary>
        /// A shallow copy: the copy shares the report object.
        /// </summary>
        public ReportCriteria Copy()
        {
            return (ReportCriteria)this.MemberwiseClone();
        }

        #endregion
    }

    #endregion
}
