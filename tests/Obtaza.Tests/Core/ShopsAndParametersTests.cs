/*
 * Saves a parameter value and a shop, then checks that a second shop with the same code fails
 * validation with messages on the code and the department. After RefreshSettings it reads both
 * saved values back through ComponentManager.
 */
using Obtaza.PrideLia;
using Obtaza.PrideLia.BusinessObjects;
using Xunit;

namespace Obtaza.Tests.Core
{
    [Collection("Shell component")]
    public class ShopsAndParametersTests : CoreTestBase
    {
        [Fact]
        public void ShopsAndParametersAreSavedAndLoadedBack()
        {
            SysParameter parameter = ComponentManager.ParameterInfo;
            parameter.DefaultEnquiryShowMonths = 9;
            parameter.Update();

            SysShops shops = ComponentManager.Shops;
            SysShop shop = shops.AddNew();
            shop.ShopCode = "CAM";
            shop.ShopName = "Camden";
            shop.SageDepartment = "1";
            Assert.True(shops.UpdateAll(), shop.ErrorMessage);

            // This shop sits in a separate collection and is only validated, never saved, so the
            // clash with CAM can only come from the shop already stored.
            SysShop wrong = new SysShops().AddNew();
            wrong.ShopCode = "CAM";
            wrong.SageDepartment = "77";
            Assert.False(wrong.Validate());
            Assert.Contains("same code", wrong.ErrorMessage);
            Assert.Contains("Department", wrong.ErrorMessage);

            ComponentManager.RefreshSettings();
            Assert.Equal(9, ComponentManager.ParameterInfo.DefaultEnquiryShowMonths);
            Assert.Equal("Camden", ComponentManager.GetShopNameByDepartment("1"));
        }
    }
}
