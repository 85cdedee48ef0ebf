/*
 * Imports the CSV, then runs the mis-mapping dialog through ComponentManager.ManageMissMapping. A
 * timer fills in the new categories' nominal code and the tax codes' Sage code, then presses Ok.
 * The test then checks that every pending line took those codes.
 */
using System.Collections;
using System.Linq;
using System.Windows.Forms;
using Obtaza.PrideLia.Franchise.BusinessObjects;
using Obtaza.PrideLia.Franchise.UI.Forms;
using Obtaza.PrideLia.UI.Controls;
using Xunit;
using Grid = Obtaza.PrideLia.UI.Grids.XGridBase;

namespace Obtaza.Tests.Franchise
{
    [Collection("Shell component")]
    public class MappingTests : FranchiseTestBase
    {
        /// <summary>The mis-mapping dialog as the module opens it: the new category and tax code get Sage codes and the pending lines take them.</summary>
        [Fact]
        public void UnknownCategoriesAndTaxCodesAreMappedAndThePendingLinesRemapped()
        {
            FCSupplierInvoice invoice = Import(WriteCsv("ACC_20240102.csv"), "ACC MB 02-01-2024");
            Timer timer = new Timer { Interval = 200 };
            timer.Tick += delegate
            {
                // Ticks can come before the dialog is shown, so it waits until the dialog exists,
                // then stops the timer so the edits run once.
                NominalMissmappingForm form = Application.OpenForms.OfType<NominalMissmappingForm>().FirstOrDefault();
                if (form == null) return;
                timer.Stop();
                foreach (FCProductCategory category in (IEnumerable)((Grid)form.Controls.Find("productCatgeoryGrid1", true)[0]).DataSource)
                    category.SageNominalCode = "5000";
                foreach (FCTaxCode taxCode in (IEnumerable)((Grid)form.Controls.Find("taxCodeGrid1", true)[0]).DataSource)
                    taxCode.SageTaxCode = 1;
                ((DialogButtonPanel)form.Controls.Find("dialogButtonPanel1", true)[0]).PerformClick(DialogButtonEnum.Ok);
            };
            timer.Start();

            // ManageMissMapping blocks on the modal dialog while the timer fills it in from the
            // message loop.
            Assert.True(Obtaza.PrideLia.Franchise.UI.ComponentManager.ManageMissMapping());

            FCPendInvoiceCreditLines lines = new FCPendInvoiceCreditLines();
            lines.LoadPendingBySupplierInvoice(invoice.SupplierInvoiceID);
            // Every pending line now carries nominal 5000 and tax code 1.
            Assert.All(lines, l => Assert.Equal("5000 1", l.SageNominalCode + " " + l.SageTaxCode));
            // A fresh dialog's InitializeForm returns false now that the categories and tax codes
            // are mapped.
            Assert.False(new NominalMissmappingForm().InitializeForm());
        }
    }
}
