/*
 * Fills one error and two warnings, shows ProcessErrorWarningForm with them and a title, then
 * finds its two grids by name. It checks the first error's message, the warning count and the
 * form's caption. The class does not derive from CoreTestBase, so no database or Sage login is set
 * up.
 */
using System;
using Obtaza.PrideLia;
using Obtaza.PrideLia.UI.Forms;
using Obtaza.PrideLia.UI.Grids;
using Xunit;

namespace Obtaza.Tests.Core
{
    [Collection("Shell component")]
    public class ProcessErrorWarningFormTests
    {
        [Fact]
        public void FormListsErrorsAndWarnings()
        {
            ProcessErrors errors = new ProcessErrors();
            errors.Add(new ProcessError(3, "Unknown shop", new Exception("Shop X99 is not set-up")));
            ProcessWarnings warnings = new ProcessWarnings();
            warnings.Add(new ProcessWarning(4, "Zero amount"));
            warnings.Add(new ProcessWarning(7, "Duplicate line"));

            using (ProcessErrorWarningForm form = new ProcessErrorWarningForm())
            {
                form.InitializeForm("Sales Import", errors, warnings);
                form.Show();

                // Find with true searches nested controls, and [0] throws if no control has that
                // name.
                ImportErrorGrid errorGrid = (ImportErrorGrid)form.Controls.Find("importErrorGrid1", true)[0];
                ImportWarningGrid warningGrid = (ImportWarningGrid)form.Controls.Find("importWarningGrid1", true)[0];
                Assert.Equal("Unknown shop", errorGrid.DataRows[0].Cells["Message"].Value);
                Assert.Equal(2, warningGrid.DataRows.Count);
                Assert.Equal("Sales Import", form.Text);
            }
        }
    }
}
