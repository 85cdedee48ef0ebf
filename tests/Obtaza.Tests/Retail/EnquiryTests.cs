using System;
using System.Data;
using Obtaza.PrideLia.Retail;
using Xunit;

namespace Obtaza.Tests.Retail
{
    [Collection("Shell component")]
    public class EnquiryTests : RetailTestBase
    {
        [Fact]
        public void EnquiryByDayAndShopSummaryAndDeletingAPendingDay()
        {
            Import(new[] { _day1, _day2 }, 20);

            DataTable enquiry = TransactionEnquriyManager.Select(_shop.ShopID, _day1, _day2, TransactionTypeEnum.Any, true);
            Assert.Equal(2, enquiry.Rows.Count);
            Assert.Equal(100.0, Convert.ToDouble(enquiry.Rows[0]["Food Sales"]));
            Assert.Equal(108.0, Convert.ToDouble(enquiry.Rows[0][TransactionEnquriyManager.FIELD_TotalGrossSales]));
            Assert.Equal(105.0, Convert.ToDouble(enquiry.Rows[0]["Total Lodgements"]));

            DataTable summary = TransactionManager.GetTransactionSummary(_shop.ShopID, _day1, _day2, true);
            Assert.Equal(2, summary.Rows.Count);
            Assert.Equal(108.0, Convert.ToDouble(summary.Rows[0]["SalesGrossValue"]));
            Assert.Equal(-3.0, Convert.ToDouble(summary.Rows[0]["TillDifference"]));

            TransactionManager.Delete(_shop.ShopID, _day1, true);
            summary = TransactionManager.GetTransactionSummary(_shop.ShopID, _day1, _day2, true);
            Assert.Equal(_day2, (DateTime)summary.Rows[0]["TransactionDate"]);
            Assert.Equal(1, summary.Rows.Count);
        }
    }
}
