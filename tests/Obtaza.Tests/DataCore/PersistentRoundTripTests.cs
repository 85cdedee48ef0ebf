/*
 * Takes one shop through insert, update, load and delete, and then through the validation that
 * runs on Update.
 */
using System.Data;
using System.Linq;
using Obtaza.CodeBase;
using Obtaza.Data.Core;
using Obtaza.PrideLia.BusinessObjects;
using Obtaza.Tests.Core;
using Xunit;

namespace Obtaza.Tests.DataCore
{
    /// <summary>The persistent-object rules of Obtaza.Data.Core, through the add-on's shop record on its database.</summary>
    [Collection("Shell component")]
    public class PersistentRoundTripTests : CoreTestBase
    {
        [Fact]
        public void ShopIsInsertedWithItsIdentityUpdatedLoadedAndDeleted()
        {
            SysShop shop = new SysShops().AddNew();
            shop.ShopCode = "CAM";
            shop.ShopName = "Camden";
            shop.SageDepartment = "1";
            shop.LoginName = "MANAGER";
            shop.Update();
            // Update on a new row fills ShopID with the identity the database assigned.
            Assert.True(shop.ShopID > 0);

            shop.ShopName = "Camden Lock";
            // Setting a property after the insert marks the row Modified, and the next Update
            // writes the new name, as the reload confirms.
            Assert.Equal(DataRowState.Modified, shop.RowState);
            shop.Update();
            SysShops loaded = new SysShops();
            Assert.True(loaded.Load(shop.ShopID));
            Assert.Equal("Camden Lock", loaded[0].ShopName);

            // Deletion is requested by setting RowState to Deleted and calling Update. Load then
            // returns false because no row has that ID.
            loaded[0].RowState = DataRowState.Deleted;
            loaded[0].Update();
            Assert.False(new SysShops().Load(shop.ShopID));
        }

        [Fact]
        public void MissingInvalidAndTooLongFieldsFailValidation()
        {
            SysShop shop = new SysShops().AddNew();
            shop.RecordTimeStamp = MyDateTime.MinValue;
            AvValidationException ex = Assert.Throws<AvValidationException>(() => shop.Update());
            // The messages are compared as a sequence, so they must come in this order.
            // MyDateTime.MinValue counts as not a valid timestamp.
            Assert.Equal(new[] { "ShopCode is required.", "SageDepartment is required.", "RecordTimeStamp does not hold a valid value." },
                ex.ExceptionList.Select(e => e.Message));

            shop.ShopCode = "CAMDEN1";
            shop.SageDepartment = "1";
            shop.RecordTimeStamp = System.DateTime.Now;
            ex = Assert.Throws<AvValidationException>(() => shop.Update());
            // With the other fields now valid, the 7-character code CAMDEN1 is the only fault, one
            // character over the 6-character limit.
            Assert.IsType<AvDataOverflowException>(ex.ExceptionList.Single());
            Assert.Equal("ShopCode is longer than 6 characters.", ex.ExceptionList.Single().Message);
        }
    }
}
