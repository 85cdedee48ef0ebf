using System;
using Obtaza.PrideLia.COVelmeria.Controls;

namespace Obtaza.PrideLia.COVelmeria.Report
{
    /// <summary>
    /// The standard report run: the chosen standard report for every Sage department, one
    /// worksheet per department in a single workbook, which is then opened.
    /// </summary>
    public class EvdeViaReportGenerator
    {
        #region Private Members

        private ReportCriteria _criteria;
        private ProcessErrors _errors;

        #endregion

        #region Public Properties

        /// <summary>
        /// One entry per department whose report could not be built.
        /// </summary>
        public ProcessErrors Errors
        {
            get { return _errors; }
        }

        #endregion

        #region Public Methods

        public EvdeViaReportGenerator(ReportCriteria criteria)
        {
            _criteria = criteria;
            _errors = new ProcessErrors();
        }

        /// <summary>
        /// Returns false when a department failed; the workbook then holds the others.
        /// </summary>
        public bool BuildReport()
        {
            _errors.Clear();
            ReportBookControl book = new ReportBookControl();
            try
            {
                book.InitializeControl();
                // "All Departments" comes first in the list, so the first sheet is the total.
                foreach (SageDepartment department in SageService.SageDepartments)
                {
                    try
                    {
                        ReportCriteria criteria = _criteria.Copy();
                        criteria.Department = department.Reference;
                        book.AddReport(criteria);
                    }
                    catch (Exception ex)
                    {
                        _errors.Add(new ProcessError(department.Reference, department.DisplayName, ex));
                    }
                }

                ExcelExportOptions options = new ExcelExportOptions();
                options.FileBaseName = _criteria.ExcelFileNameBase;
                options.ReportFolder = ComponentManager.ApplicationFolderPathTemp;
                options.ExportReports = ExcelExportOptions.ExportReportsEnum.AllAsSingleFile;
                options.ExcelSheetName = ExcelExportOptions.ExcelSheetNameEnum.Shop;
                options.AfterExportAction = ExcelExportOptions.AfterExportActionEnum.OpenFile;
                book.ExportToExcel(options);
            }
            catch (Exception ex)
            {
                _errors.Add(new ProcessError(0, "Standard VelroTo's Report Generator", ex));
            }
            finally
            {
                book.Dispose();
            }
            return _errors.Count == 0;
        }

        #endregion
    }
}
