/*
 * Shows a finished validation's exceptions in a grid, with a title that names the report and the
 * check that ran. The service's IsSageValidation flag decides both the title and the column the
 * grid groups by.
 */
using System.Drawing;
using System.Windows.Forms;
using Obtaza.PrideLia.COVelmeria.Grids;
using Obtaza.PrideLia.UI.Forms;

namespace Obtaza.PrideLia.COVelmeria.Forms
{
    /// <summary>
    /// Lists the nominal codes a report validation found, grouped by category.
    /// </summary>
    public class ReportValidatorServiceExceptionForm : ContentFormBase
    {
        #region Fields

        private ReportValidatorServiceExceptionGrid exceptionGrid1;

        #endregion

        #region Constructor

        public ReportValidatorServiceExceptionForm()
        {
            InitializeComponent();
        }

        #endregion

        #region Public Methods

        public void InitializeForm(ReportValidatorService service)
        {
            if (service.IsSageValidation)
                InitializeForm(string.Format("{0} - Nominal codes of the Sage Chart of Accounts not in the report", service.Report.Name), new Size(800, 600));
            else
                InitializeForm(string.Format("{0} - Nominal codes in more than one report item", service.Report.Name), new Size(800, 600));
            toolBar.Visible = false;

            // A chart check groups by category and an overlap check by nominal code. The grid is
            // set up before its rows are loaded.
            exceptionGrid1.InitializeGrid(service.IsSageValidation ? "Category" : "NominalCode");
            exceptionGrid1.RefershGrid(service.Exceptions);
        }

        #endregion

        #region Component Designer generated code

        private void InitializeComponent()
        {
            this.exceptionGrid1 = new ReportValidatorServiceExceptionGrid();
            this.exceptionGrid1.Dock = DockStyle.Fill;
            this.mainContainerPanel.Controls.Add(this.exceptionGrid1);
            this.Name = "ReportValidatorServiceExceptionForm";
        }

        #endregion
    }
}
