/*
 * Imports the first day with a second cash split of 20 (40 + 20 = 60) and the second day with 10
 * (40 + 10 against 60), then posts both days. The post returns false with a single split mismatch
 * error. Only the first day's headers reach the Sage audit table for customer CASH, and that day
 * moves from the pending summary to the posted details with its URN.
 */
using System;
using System.Collections.Generic;
using System.Data.Odbc;
using Obtaza.PrideLia.Retail;
using Obtaza.PrideLia.Retail.BusinessObjects;
using Obtaza.PrideLia.Retail.SageLink;
using Xunit;

namespace Obtaza.Tests.Retail
{
    [Collection("Shell component")]
    public class PostingTests : RetailTestBase
    {
        [Fact]
        public void DayIsPostedToSageAndADayWithUnevenSplitsIsRefused()
        {
            Import(new[] { _day1 }, 20);
            Import(new[] { _day2 }, 10);
            List<string> before = SageHeaders();

            TransactionService service = new TransactionService();
            Assert.False(service.PostPendingTransaction(_shop.ShopID, _day1, _day2));

            Assert.Contains("Lodgements Split Total Mismatch", service.Errors[0].Message);
            Assert.Equal(1, service.Errors.Count);
            List<string> posted = SageHeaders();
            // Removes the headers that existed before the post so that only new ones are compared.
            posted.RemoveRange(0, before.Count);
            // First day only: food SI 100/20, drink SC 10/2 from -12 gross and -2 tax, cash
            // lodgements SR 40 and SR 20, card SR 45, and SC 3 for the till difference.
            Assert.Equal(new[] { "SI 100.00 20.00", "SC 10.00 2.00", "SR 40.00 0.00", "SR 20.00 0.00", "SR 45.00 0.00", "SC 3.00 0.00" }, posted);
            Assert.Equal(0, TransactionManager.GetTransactionSummary(_shop.ShopID, _day1, _day1, true).Rows.Count);
            Assert.Equal(1, TransactionManager.GetTransactionSummary(_shop.ShopID, _day2, _day2, true).Rows.Count);
            // The first day now appears among the posted transactions.
            object postedID = TransactionManager.GetPostedTransactionDetails(_shop.ShopID, _day1, _day1, TransactionTypeEnum.Any).Rows[0]["TransactionID"];
            Assert.Equal(999, RCPostedTransactions.Fetch(Convert.ToInt64(postedID)).PostedURN);
        }

        /// <summary>The stand-in company's headers on the EPoS customer, in posting order.</summary>
        private static List<string> SageHeaders()
        {
            List<string> headers = new List<string>();
            using (OdbcConnection sage = new OdbcConnection("DRIVER={Sage Line 50 v28};DIR=.;UID=manager;PWD=;"))
            {
                sage.Open();
                // Ordering by header_number puts the list in posting order, and each row is
                // formatted as "type net tax" with two decimals.
                OdbcDataReader reader = new OdbcCommand("select type, net_amount, tax_amount from audit_header where account_ref = 'CASH' order by header_number", sage).ExecuteReader();
                while (reader.Read())
                    headers.Add(string.Format("{0} {1:0.00} {2:0.00}", reader[0], reader[1], reader[2]));
            }
            return headers;
        }
    }
}
