using System;
using Obtaza.PrideLia.Franchise.BusinessObjects;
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
            Assert.ThrowsAny<Exception>(() => parameter.Update());
            parameter.CentralBillingSupplierCode = "BREW01";
            parameter.ExportPath = Folder("Exports2");
            parameter.Update();

            FranchiseManager.RefreshSettings();
            Assert.Equal("BREW01 " + Folder("Exports2"), FranchiseManager.ParameterInfo.CentralBillingSupplierCode + " " + FranchiseManager.ParameterInfo.ExportPath);
        }
    }
}
