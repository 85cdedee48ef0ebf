using System;
using System.IO;
using Obtaza.PrideLia.BusinessObjects;
using Obtaza.PrideLia.Franchise;
using Obtaza.PrideLia.Franchise.BusinessObjects;
using Obtaza.PrideLia.Franchise.DTS;
using Obtaza.Tests.Core;
using Xunit;
using FranchiseManager = Obtaza.PrideLia.Franchise.ComponentManager;

namespace Obtaza.Tests.Franchise
{
    /// <summary>
    /// The Franchise settings the jobs need, saved through the module: one restaurant (CAM01,
    /// Sage department 1), the four folders and the central billing supplier FOOD01.
    /// </summary>
    public abstract class FranchiseTestBase : CoreTestBase
    {
        /// <summary>Last month's 2nd: the documents' date.</summary>
        protected readonly DateTime _day = DateTime.Today.AddDays(1 - DateTime.Today.Day).AddMonths(-1).AddDays(1);

        protected FranchiseTestBase()
        {
            SysShop shop = Obtaza.PrideLia.ComponentManager.Shops.AddNew();
            shop.ShopCode = "CAM01";
            shop.ShopName = "Camden";
            shop.SageDepartment = "1";
            shop.McDVPNSetDefaults();
            shop.McDVPNDataFolder = "McData";
            Assert.True(Obtaza.PrideLia.ComponentManager.Shops.UpdateAll(), shop.ErrorMessage);

            FranchiseManager.RefreshSettings();
            FCParameter parameter = FranchiseManager.ParameterInfo;
            parameter.ImportPath = Folder("Imports");
            parameter.ExportPath = Folder("Exports");
            parameter.ArchivePath = Folder("Archive");
            parameter.LogPath = Folder("Logs");
            parameter.CentralBillingSupplierCode = "FOOD01";
            parameter.NarrativePrefix = "MB";
            parameter.Update();
        }

        protected string Folder(string name)
        {
            return Directory.CreateDirectory(Path.Combine(_folder, name)).FullName;
        }

        /// <summary>
        /// A supplier CSV in the import folder: invoice INV1001 (buns 50.00 + 10.00 tax, cola syrup
        /// 30.00 + 6.00) and credit CRN2001 (buns -10.00 - 2.00), VAT code S at 20%, for CAM01, plus the rows given.
        /// </summary>
        protected string WriteCsv(string name, params string[] extraRows)
        {
            string date = _day.ToString("yyyy-MM-dd");
            string path = Path.Combine(FranchiseManager.ParameterInfo.ImportPath, name);
            File.WriteAllLines(path, new[]
            {
                "RestaurantNo,InvoiceNumber,InvoiceDate,LineNo,Category,WrinNo,Description,VatCode,Quantity,Value,VatNet,VatValue,VatRate,CurrencyCode,CustomerOrder",
                "CAM01,INV1001," + date + ",1,FOOD,P100,Burger Buns,S,10,50.00,50.00,10.00,20,EUR,",
                "CAM01,INV1001," + date + ",2,DRINK,P200,Cola Syrup,S,2,30.00,30.00,6.00,20,EUR,",
                "CAM01,CRN2001," + date + ",1,FOOD,P100,Burger Buns,S,2,-10.00,-10.00,-2.00,20,EUR,",
            });
            File.AppendAllLines(path, extraRows);
            return path;
        }

        /// <summary>Imports the CSV as the Import File window does; returns the new invoice.</summary>
        protected FCSupplierInvoice Import(string path, string invoiceNo)
        {
            MBImportFileManager manager = new MBImportFileManager(path, invoiceNo);
            Assert.True(manager.ReadFile());
            return manager.SupplierInvoice;
        }

        /// <summary>FOOD and DRINK to 5000, product P200 to 5010, tax code S to Sage T1; re-applied.</summary>
        protected static void MapAll()
        {
            foreach (FCProductCategory category in FranchiseManager.FCProductCategorys)
                category.SageNominalCode = "5000";
            Assert.True(FranchiseManager.FCProductCategorys.UpdateAll());
            foreach (FCProduct product in FranchiseManager.FCProducts)
                if (product.ProductCode == "P200") product.SageNominalCode = "5010";
            Assert.True(FranchiseManager.FCProducts.UpdateAll());
            foreach (FCTaxCode taxCode in FranchiseManager.FCTaxCodes)
                taxCode.SageTaxCode = 1;
            Assert.True(FranchiseManager.FCTaxCodes.UpdateAll());
            TransactionManager.RefreshPeningMapping();
        }
    }
}
