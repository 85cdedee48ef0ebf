/*
 * Checks the Franchise settings saved by the base class. The second test saves a new supplier and
 * export path, and an unknown supplier code makes Update throw. The third saves through the
 * settings window: the first Save fails on a category without a nominal code, and a timer reads
 * and closes the error dialog. A retry after fixing the category stores everything.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using Obtaza.PrideLia.Franchise.BusinessObjects;
using Obtaza.PrideLia.Franchise.UI.Forms;
using Obtaza.PrideLia.UI.Controls;
using Obtaza.PrideLia.UI.Forms;
using Obtaza.Tests.Core;
using Xunit;
using FranchiseManager = Obtaza.PrideLia.Franchise.ComponentManager;

namespace Obtaza.Tests.Franchise
{
    [Collection("Shell component")]
    public class SettingsTests : FranchiseTestBase
    {
        [Fact]
        public void SettingsAreSavedAndTheSupplierIsCheckedAgainstSage()
        {
            FranchiseManager.RefreshSettings();
            FCParameter parameter = FranchiseManager.ParameterInfo;
            Assert.Equal("FOOD01", parameter.CentralBillingSupplierCode);
            Assert.Equal(Folder("Archive"), parameter.ArchivePath);
            Assert.Equal("MANAGER", parameter.LoginName);

            parameter.CentralBillingSupplierCode = "NOSUCH";
            // An unknown supplier code makes Update throw; the following valid code saves.
            Assert.ThrowsAny<Exception>(() => parameter.Update());
            parameter.CentralBillingSupplierCode = "BREW01";
            parameter.ExportPath = Folder("Exports2");
            parameter.Update();

            // RefreshSettings reloads the parameters, so the check reads the stored values rather
            // than the edited object.
            FranchiseManager.RefreshSettings();
            Assert.Equal("BREW01 " + Folder("Exports2"), FranchiseManager.ParameterInfo.CentralBillingSupplierCode + " " + FranchiseManager.ParameterInfo.ExportPath);
        }

        [Fact]
        public void SaveInTheSettingsWindowRetriedAfterAnInvalidCategoryStoresEverything()
        {
            using (SettingForm form = new SettingForm())
            {
                form.InitializeControl();
                form.Show();
                // The prefix change is saved by the same Save as the categories.
                FranchiseManager.ParameterInfo.NarrativePrefix = "FR";
                FCProductCategory food = FranchiseManager.FCProductCategorys.AddNew();
                food.CategoryCode = "FOOD";
                food.CategoryName = "Food";
                food.SageNominalCode = "5000";
                // SUNDRY has no nominal code, which makes the first Save fail.
                FCProductCategory sundry = FranchiseManager.FCProductCategorys.AddNew();
                sundry.CategoryCode = "SUNDRY";
                sundry.CategoryName = "Sundry";
                DialogButtonPanel buttons = FormControls.All(form).OfType<DialogButtonPanel>().Single();

                // The failed save's message is a dialog: the timer closes it.
                string message = null;
                // The error dialog is modal, so PerformClick does not return until the timer
                // closes it; the using block disposes the timer afterwards.
                using (Timer closer = new Timer { Interval = 200 })
                {
                    closer.Tick += delegate
                    {
                        foreach (AdvancedErrorMessageForm shown in Application.OpenForms.OfType<AdvancedErrorMessageForm>().ToList())
                        {
                            // The dialog's single TextBox holds the error text.
                            message = FormControls.All(shown).OfType<TextBox>().Single().Text;
                            shown.Close();
                        }
                    };
                    closer.Start();
                    buttons.PerformClick(DialogButtonEnum.Save);
                }
                Assert.StartsWith("Some Transaction Type setting is invalid", message);

                // With a nominal code on SUNDRY, the retried Save succeeds and stores both
                // categories and the prefix.
                sundry.SageNominalCode = "5010";
                buttons.PerformClick(DialogButtonEnum.Save);
            }

            FranchiseManager.RefreshSettings();
            Assert.Equal("FR", FranchiseManager.ParameterInfo.NarrativePrefix);
            Assert.Equal(new[] { "FOOD 5000", "SUNDRY 5010" }, FranchiseManager.FCProductCategorys.Select(c => c.CategoryCode + " " + c.SageNominalCode).OrderBy(c => c));
        }
    }
}
