/*
 * Imports one day, edits the pending cash transaction's receipt value and its lodgement splits,
 * then refetches it to check that the edits were stored. UpdateSplits throws while the splits do
 * not add up to the receipt value and saves them once they do.
 */
using System;
using System.Linq;
using Obtaza.PrideLia.Retail;
using Obtaza.PrideLia.Retail.BusinessObjects;
using Xunit;
using RetailManager = Obtaza.PrideLia.Retail.ComponentManager;

namespace Obtaza.Tests.Retail
{
    [Collection("Shell component")]
    public class EditTransactionTests : RetailTestBase
    {
        [Fact]
        public void TransactionIsEditedAndALodgementSplit()
        {
            Import(new[] { _day1 }, 20);
            RCPendingTransactions rows = new RCPendingTransactions();
            // Loads the day's pending rows for the cash link (ICAFNI) and takes the first row's
            // ID, which is then fetched on its own.
            rows.Load(_shop.ShopID, _day1, RetailManager.RCTransactionTypeLinks.First(l => l.IntegrationCode == "ICAFNI").TransactionTypeLinkID);
            RCPendingTransaction cash = RCPendingTransactions.Fetch(rows.First.PendingTransactionID);

            cash.ReceiptValue = 65;
            cash.IsValueModified = true;
            cash.Update();
            RCPendingLodegmentSplit split = cash.Splits.AddNew();
            split.ReceiptReference = "LOD/1003";
            split.ReceiptValue = 99;
            // The import gave splits of 40 and 20, so with 99 they total 159 against the edited
            // receipt of 65, and saving throws.
            Assert.Throws<Exception>(() => cash.UpdateSplits());
            split.ReceiptValue = 5;
            // 40 + 20 + 5 = 65 now matches the receipt value.
            cash.UpdateSplits();

            bool modified;
            Assert.True(TransactionManager.TransactionHasSplits(cash.PendingTransactionID, out modified));
            // Refetching makes the assertions read the stored values rather than the edited object
            // in memory.
            cash = RCPendingTransactions.Fetch(cash.PendingTransactionID);
            Assert.Equal(65, cash.ReceiptValue);
            Assert.True(cash.IsValueModified);
            Assert.Equal(new[] { 5.0, 20, 40 }, cash.Splits.Select(s => s.ReceiptValue).OrderBy(v => v));
        }
    }
}
