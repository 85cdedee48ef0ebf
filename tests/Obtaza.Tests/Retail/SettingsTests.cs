/*
 * Exercises the Retail settings: links checked against Sage records, a shop-specific nominal
 * override that reaches already-imported pending rows, and the SettingForm UI. The UI tests cover
 * the link grid's insertion row, the restaurant grid, and the import page's address box, saved
 * through the dialog buttons. Controls are found by type and text through FormControls.All. Failed
 * saves are checked through the objects' ErrorMessage and the error dialog's text.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using Obtaza.PrideLia.BusinessObjects;
using Obtaza.PrideLia.Retail;
using Obtaza.PrideLia.Retail.BusinessObjects;
using Obtaza.PrideLia.Retail.UI.Forms;
using Obtaza.PrideLia.Retail.UI.Grids;
using Obtaza.PrideLia.UI.Controls;
using Obtaza.PrideLia.UI.Forms;
using Obtaza.Tests.Core;
using Xunit;
using RetailManager = Obtaza.PrideLia.Retail.ComponentManager;

namespace Obtaza.Tests.Retail
{
    [Collection("Shell component")]
    public class SettingsTests : RetailTestBase
    {
        [Fact]
        public void SettingsAreSavedWithLinksAndShopOverridesCheckedAgainstSage()
        {
            Assert.Empty(Import(new[] { _day1 }, 20).Errors);
            RCTransactionTypeLinks links = RetailManager.RCTransactionTypeLinks;
            RCTransactionTypeLink food = links.First(l => l.IntegrationCode == "ICAB01");
            // After saving, the link carries the Sage nominal's description and the rate of tax
            // code 1.
            Assert.Equal("Food Sales", food.SageNominalDescr);
            Assert.Equal(20, food.SageTaxRate);

            RCTransactionTypeLinkShop shopLink = food.ShopLinks.AddNew();
            shopLink.ShopID = _shop.ShopID;
            shopLink.SageNominalCode = "4900";
            RCTransactionTypeLink cheque = AddLink(links, 3, "ICAEBI", "", "Cheque", null, "1299");
            // One invalid link makes UpdateAll fail, and the error sits on the cheque link with
            // bank 1299. Removing that link lets the rest, including the shop override, save.
            Assert.False(links.UpdateAll());
            Assert.False(string.IsNullOrEmpty(cheque.ErrorMessage));
            links.Remove(cheque);
            Assert.True(links.UpdateAll());
            // Remaps the pending rows so the day imported before the override picks up nominal
            // 4900.
            TransactionManager.RefreshPeningMapping();

            // Reloads the settings so the links and their shop overrides are read back from
            // storage.
            RetailManager.RefreshSettings();
            food = RetailManager.RCTransactionTypeLinks.First(l => l.IntegrationCode == "ICAB01");
            Assert.Equal("Other Income", food.ShopLinks.Single().SageNominalDescr);
            RCPendingTransactions pending = new RCPendingTransactions();
            Assert.True(pending.Load(_shop.ShopID, _day1, food.TransactionTypeLinkID));
            // The pending row takes the shop override's nominal and the shop's department 1.
            Assert.Equal("4900", pending.First.SageNominalCode);
            Assert.Equal("1", pending.First.SageDepartment);
        }

        [Fact]
        public void SettingsReopenWithTheSavedLinksAndTakeALinkTypedInTheInsertionRowWhenItIsLeft()
        {
            SettingForm form = new SettingForm();
            form.InitializeControl();
            TransactionTypeLinkGrid grid = FormControls.All(form).OfType<TransactionTypeLinkGrid>().Single();
            Assert.Equal(4, grid.DataRows.Count);
            // After initialisation the first saved link is the current one.
            Assert.Same(grid.DataRows[0].SourceObject, grid.CurrentTransactionTypeLink);

            grid.CurrentRow = grid.InsertionRow;
            grid.InsertionRow.Cells["Description"].Value = "Tips";
            grid.InsertionRow.Cells["IntegrationCode"].Value = "ICATIP";
            // Leaving the insertion row commits the typed link: the rows go from 4 to 5 and the
            // link appears in the manager's collection.
            grid.CurrentRow = grid.DataRows[0];

            Assert.Equal(5, grid.DataRows.Count);
            Assert.Contains(RetailManager.RCTransactionTypeLinks, l => l.Description == "Tips" && l.IntegrationCode == "ICATIP");
        }

        [Fact]
        public void ShopIsAddedAndSavedInTheSettingsWindowWhoseImportPageShowsAndSavesItsValues()
        {
            using (SettingForm form = new SettingForm())
            {
                form.InitializeControl();
                form.Show();
                List<Control> controls = FormControls.All(form);
                // Index 2 shows the import page, and its address box is found by the value saved
                // in the base settings.
                controls.OfType<TabControl>().Single().SelectedIndex = 2;
                TextBox address = controls.OfType<TextBox>().Single(t => t.Text == @"\\127.0.0.1\c$");
                controls.OfType<Button>().Single(b => b.Text == "Add Restaurant").PerformClick();
                DataGridView grid = controls.OfType<DataGridView>().Single(g => g.Columns.Contains("ShopCode"));
                DataGridViewRow row = grid.Rows[grid.Rows.Count - 1];
                row.Cells["ShopCode"].Value = "KEN02";
                row.Cells["ShopName"].Value = "Kensington";
                // Department 999 makes the first save fail, as the assertions below show.
                row.Cells["SageDepartment"].Value = "999";
                SysShop shop = (SysShop)row.DataBoundItem;
                address.Text = @"\\127.0.0.2\c$";
                DialogButtonPanel buttons = controls.OfType<DialogButtonPanel>().Single();

                // The failed save's message is a dialog: the timer closes it.
                List<string> messages = new List<string>();
                // A Windows Forms timer ticks on the UI thread while the modal error dialog runs
                // its message loop. That lets the handler record the dialog's text and close it;
                // without it the Save click would not return.
                using (Timer closer = new Timer())
                {
                    closer.Interval = 200;
                    closer.Tick += delegate
                    {
                        foreach (AdvancedErrorMessageForm shown in Application.OpenForms.OfType<AdvancedErrorMessageForm>().ToList())
                        {
                            messages.Add(FormControls.All(shown).OfType<TextBox>().Single().Text);
                            shown.Close();
                        }
                    };
                    closer.Start();
                    buttons.PerformClick(DialogButtonEnum.Save);
                }
                // Exactly one error dialog was shown, and the shop holds the cause.
                Assert.StartsWith("Some Shop details failed", messages.Single());
                Assert.StartsWith("Invalid Department Code", shop.ErrorMessage);

                row.Cells["SageDepartment"].Value = "2";
                // With department 2 the save succeeds and stores both the new shop and the edited
                // address.
                buttons.PerformClick(DialogButtonEnum.Save);
                Assert.Equal("Kensington", SysShops.Fetch(shop.ShopID).ShopName);
                Assert.Equal(@"\\127.0.0.2\c$", RCParameters.Fetch().McDVPNIPAddress);
            }
        }
    }
}
