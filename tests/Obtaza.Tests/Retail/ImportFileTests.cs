/*
 * Runs the shop's sales import twice through RetailTestBase.Import: first for _day1 alone, then
 * for five days around it. The test then checks which days the second run imports, the warnings it
 * gives in order, and the pending food transaction it stores for _day2.
 */
using System;
using System.Linq;
using Obtaza.PrideLia.Retail.BusinessObjects;
using Obtaza.PrideLia.Retail.DTS;
using Xunit;
using RetailManager = Obtaza.PrideLia.Retail.ComponentManager;

namespace Obtaza.Tests.Retail
{
    [Collection("Shell component")]
    public class ImportFileTests : RetailTestBase
    {
        [Fact]
        public void SalesFileImportSkipsKnownEarlyAndCurrentDaysAndStoresNetValues()
        {
            // The first run stores _day1, so the second run meets that day as already imported.
            Assert.Equal(1, Import(new[] { _day1 }, 20).ImportedDaysCount);

            // The test expects only _day2 to be imported here, because the day 120 days back lies
            // before StartDate, which the base class sets 90 days back.
            SalesImportFileManager manager = Import(new[] { DateTime.Today.AddDays(-120), _day1, _day2, DateTime.Today, DateTime.Today.AddDays(1) }, 20);

            Assert.Empty(manager.Errors);
            Assert.Equal(1, manager.ImportedDaysCount);
            Assert.Equal(3, manager.Warnings.Count);
            Assert.Contains("earlier than the starting date", manager.Warnings[0].Message);
            Assert.Contains("already imported", manager.Warnings[1].Message);
            Assert.Contains("today or in the future", manager.Warnings[2].Message);

            RCTransactionTypeLink food = RetailManager.RCTransactionTypeLinks.First(l => l.IntegrationCode == "ICAB01");
            RCPendingTransactions pending = new RCPendingTransactions();
            Assert.True(pending.Load(_shop.ShopID, _day2, food.TransactionTypeLinkID));
            // SalesLines writes food as 120 gross with 20 tax, and the ICAB01 link is gross, so
            // the stored net is 120 - 20 = 100.
            Assert.Equal(100, pending.First.SalesNetValue);
            Assert.Equal(20, pending.First.SalesTaxValue);
            Assert.Equal("4000", pending.First.SageNominalCode);
        }
    }
}
