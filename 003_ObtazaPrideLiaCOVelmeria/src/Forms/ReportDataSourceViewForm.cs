/*
 * Shows, in a large grid window, the budget figures a run report was built from. It shows either
 * the whole source set or the subset behind one item and column. Both public InitializeForm
 * overloads build a title and a data set and pass them to the private overload. That overload
 * sizes the form, hides the toolbar, sets the grid up for departmental data or not, and then loads
 * the rows.
 */
using System.Windows.Forms;
using Obtaza.PrideLia.COVelmeria.Grids;
using Obtaza.PrideLia.COVelmeria.ObjectStore.BusinessObjects;
using Obtaza.PrideLia.UI.Forms;

namespace Obtaza.PrideLia.COVelmeria.Forms
{
    /// <summary>
    /// Shows the Sage figures a report was built from: all of them, or those behind one cell.
    /// </summary>
    public class ReportDataSourceViewForm : ContentFormBase
    {
        #region Fields

        private BudgetInfoGrid budgetInfoGrid1;

        #endregion

        #region Constructor

        public ReportDataSourceViewForm()
        {
            InitializeComponent();
        }

        #endregion

        #region Public Methods

        public void InitializeForm(RunTimeReport report, bool isDepartmental)
        {
            InitializeForm(string.Format("{0} - Data Source", report.NLReport.Name), report.SourceData, isDepartmental);
        }

        /// <summary>
        /// Only the rows the cell of the item and column adds up.
        /// </summary>
        public void InitializeForm(RunTimeReport report, bool isDepartmental, NLReportGroupItem item, NLReportColumn column, ReportCriteria criteria)
        {
            // The title reads report - item - column, and the rows are narrowed by the item, the
            // column and the department in the run's criteria.
            InitializeForm(string.Format("{0} - {1} - {2}", report.NLReport.Name, item.ItemName, column.Title),
                report.SourceData.Filter(item, column, criteria.Department), isDepartmental);
        }

        #endregion

        #region Private Methods

        private void InitializeForm(string title, NLBudgetInfos dataSource, bool isDepartmental)
        {
            InitializeForm(title);
            Component.SetFormLargeSize(this);
            toolBar.Visible = false;
            // The grid's layout is set before its rows are loaded.
            budgetInfoGrid1.InitializeGrid(isDepartmental);
            budgetInfoGrid1.RefreshGrid(dataSource);
        }

        #endregion

        #region Component Designer generated code

        private void InitializeComponent()
        {
            this.budgetInfoGrid1 = new BudgetInfoGrid();
            this.budgetInfoGrid1.Dock = DockStyle.Fill;
            this.mainContainerPanel.Controls.Add(this.budgetInfoGrid1);
            this.Name = "ReportDataSourceViewForm";
        }

        #endregion
    }
}
