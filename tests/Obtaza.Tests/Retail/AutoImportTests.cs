/*
 * Points the shop's share at a unique folder, writes sales and cash dBase files for two days into
 * its McData folder, and runs the automatic import. It checks the logged status and messages, the
 * two imported days, and the two archived CSVs, and that the import folder is left empty.
 */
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
            // The shop's share \\127.0.0.1\<share> is read as the folder /127.0.0.1/<share> (MONO_IOMAP=all).
            string share = "obtaza-test-" + Guid.NewGuid().ToString("N");
            // A GUID-named share keeps runs from reading each other's files.
            ComponentManager.ParameterInfo.McDVPNIPAddress = @"\\127.0.0.1\" + share;
            ComponentManager.ParameterInfo.Update();
            string data = Directory.CreateDirectory(Path.Combine("/127.0.0.1", share, "McData")).FullName;
            WriteDbase(Path.Combine(data, "CSHICAP0.dbf"), SalesLines(new[] { _day1, _day2 }));
            WriteDbase(Path.Combine(data, "CSHDPTP0.dbf"), CashLines(new[] { _day1, _day2 }, 20));

            AutoImportMcNetCopyService service = new AutoImportMcNetCopyService();
            try
            {
                service.StartDownload();
            }
            finally
            {
                // The share is deleted in finally, even when the download throws.
                Directory.Delete(Path.Combine("/127.0.0.1", share), true);
            }

            Assert.Equal(AutoImportServiceStatusEnum.Success, service.Status);
            RCAutoImportLog log = RCAutoImportLogs.GetLast();
            RCAutoImportLogShop shopLog = log.LogShops.Single();
            Assert.Equal(AutoImportLogStatusEnum.Success, shopLog.Status);
            Assert.Equal("Success", shopLog.ResponseMessage);
            // Both days are reported in a single shop-day log entry.
            Assert.Equal("2 Days imported!", shopLog.LogShopDays.Single().ResponseMessage);
            Assert.Equal(2, TransactionManager.GetTransactionSummary(_shop.ShopID, _day1, _day2, true).Rows.Count);
            // Two CSVs end up in the archive, and none are left in the import folder.
            Assert.Equal(2, Directory.GetFiles(Path.Combine(_folder, "Archive"), "*.csv").Length);
            Assert.Empty(Directory.GetFiles(Path.Combine(_folder, "Imports")));
        }
    }
}
