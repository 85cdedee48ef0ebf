using System;
using System.IO;
using System.Linq;
using Obtaza.PrideLia.Retail;
using Obtaza.PrideLia.Retail.BusinessObjects;
using Obtaza.PrideLia.Retail.DTS;
using Xunit;

namespace Obtaza.Tests.Retail
{
    [Collection("Shell component")]
    public class AutoImportTests : RetailTestBase
    {
        [Fact]
        public void AutomatedImportCopiesConvertsImportsLogsAndArchives()
        {
            string shares = Folder("Shares");
            Environment.SetEnvironmentVariable("OBTAZA_SHOP_SHARE_ROOT", shares);
            string data = Directory.CreateDirectory(Path.Combine(shares, "127.0.0.1", "c$", "McData")).FullName;
            WriteDbase(Path.Combine(data, "CSHICAP0.dbf"), SalesLines(new[] { _day1, _day2 }));
            WriteDbase(Path.Combine(data, "CSHDPTP0.dbf"), CashLines(new[] { _day1, _day2 }, 20));

            AutoImportMcNetCopyService service = new AutoImportMcNetCopyService();
            service.StartDownload();

            Assert.Equal(AutoImportServiceStatusEnum.Success, service.Status);
            RCAutoImportLog log = RCAutoImportLogs.GetLast();
            RCAutoImportLogShop shopLog = log.LogShops.Single();
            Assert.Equal(AutoImportLogStatusEnum.Success, shopLog.Status);
            Assert.Equal("Success", shopLog.ResponseMessage);
            Assert.Equal("2 Days imported!", shopLog.LogShopDays.Single().ResponseMessage);
            Assert.Equal(2, TransactionManager.GetTransactionSummary(_shop.ShopID, _day1, _day2, true).Rows.Count);
            Assert.Equal(2, Directory.GetFiles(Path.Combine(_folder, "Archive"), "*.csv").Length);
            Assert.Empty(Directory.GetFiles(Path.Combine(_folder, "Imports")));
        }
    }
}
