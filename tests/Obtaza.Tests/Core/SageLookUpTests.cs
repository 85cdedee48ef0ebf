/*
 * Binds the Sage nominal, customer, supplier and tax-code lookups and the shop lookup. It then
 * checks how many rows each data source holds for the Sage company in use, and that no shop is
 * selected after binding.
 */
using System.Collections;
using Obtaza.PrideLia.UI.LookUps;
using Xunit;

namespace Obtaza.Tests.Core
{
    [Collection("Shell component")]
    public class SageLookUpTests : CoreTestBase
    {
        [Fact]
        public void LookUpsListTheSageCompanyAndTheShops()
        {
            SageNominalLookUp nominals = new SageNominalLookUp();
            nominals.DataBind();
            SageCustomersLookUp customers = new SageCustomersLookUp();
            customers.DataBind();
            SageSupplierLookUp suppliers = new SageSupplierLookUp();
            suppliers.DataBind();
            SageTaxLookUp taxCodes = new SageTaxLookUp();
            taxCodes.DataBind();
            SysShopLookUp shops = new SysShopLookUp();
            shops.DataBind(true);

            // DataSource is typed as object, so it is cast to IList to count its rows. The nominal
            // list only has to hold more than ten.
            Assert.True(((IList)nominals.Properties.DataSource).Count > 10);
            Assert.Equal(3, ((IList)customers.Properties.DataSource).Count);
            Assert.Equal(4, ((IList)suppliers.Properties.DataSource).Count);
            Assert.Equal(10, ((IList)taxCodes.Properties.DataSource).Count);
            Assert.Equal(1, ((IList)shops.Properties.DataSource).Count);
            Assert.Null(shops.SelectedShop);
        }
    }
}
