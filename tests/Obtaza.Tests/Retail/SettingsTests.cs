using System.Linq;
using Obtaza.PrideLia.Retail;
using Obtaza.PrideLia.Retail.BusinessObjects;
using Obtaza.PrideLia.Retail.UI.Forms;
using Obtaza.PrideLia.Retail.UI.Grids;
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
            Assert.Equal("Food Sales", food.SageNominalDescr);
            Assert.Equal(20, food.SageTaxRate);

            RCTransactionTypeLinkShop shopLink = food.ShopLinks.AddNew();
            shopLink.ShopID = _shop.ShopID;
            shopLink.SageNominalCode = "4900";
            RCTransactionTypeLink cheque = AddLink(links, 3, "ICAEBI", "", "Cheque", null, "1299");
            Assert.False(links.UpdateAll());
            Assert.False(string.IsNullOrEmpty(cheque.ErrorMessage));
            links.Remove(cheque);
            Assert.True(links.UpdateAll());
            TransactionManager.RefreshPeningMapping();

            RetailManager.RefreshSettings();
            food = RetailManager.RCTransactionTypeLinks.First(l => l.IntegrationCode == "ICAB01");
            Assert.Equal("Other Income", food.ShopLinks.Single().SageNominalDescr);
            RCPendingTransactions pending = new RCPendingTransactions();
            Assert.True(pending.Load(_shop.ShopID, _day1, food.TransactionTypeLinkID));
            Assert.Equal("4900", pending.First.SageNominalCode);
            Assert.Equal("1", pending.First.SageDepartment);
        }

        [Fact]
        public void SettingsReopenWithTheSavedLinksAndTakeALinkTypedInTheInsertionRowWhenItIsLeft()
        {
            SettingForm form = new SettingForm();
            form.InitializeControl();
            TransactionTypeLinkGrid grid = FindGrid(form);
            Assert.Equal(4, grid.DataRows.Count);
            Assert.Same(grid.DataRows[0].SourceObject, grid.CurrentTransactionTypeLink);

            grid.CurrentRow = grid.InsertionRow;
            grid.InsertionRow.Cells["Description"].Value = "Tips";
            grid.InsertionRow.Cells["IntegrationCode"].Value = "ICATIP";
            grid.CurrentRow = grid.DataRows[0];

            Assert.Equal(5, grid.DataRows.Count);
            Assert.Contains(RetailManager.RCTransactionTypeLinks, l => l.Description == "Tips" && l.IntegrationCode == "ICATIP");
        }

        private static TransactionTypeLinkGrid FindGrid(System.Windows.Forms.Control parent)
        {
            foreach (System.Windows.Forms.Control child in parent.Controls)
            {
                TransactionTypeLinkGrid grid = child as TransactionTypeLinkGrid ?? FindGrid(child);
                if (grid != null) return grid;
            }
            return null;
        }
    }
}
