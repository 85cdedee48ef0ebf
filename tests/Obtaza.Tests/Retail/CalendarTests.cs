/*
 * Builds the calendar of a month after imports and checks each day's pending and posted counts for
 * the shop, and the flag for shops missing a day. The second test checks that the 42nd cell, the
 * last day shown, is included.
 */
using System;
using System.Linq;
using Obtaza.PrideLia.Retail;
using Xunit;

namespace Obtaza.Tests.Retail
{
    [Collection("Shell component")]
    public class CalendarTests : RetailTestBase
    {
        [Fact]
        public void CalendarShowsPendingAndPostedDays()
        {
            Import(new[] { _day1, _day2 }, 20);
            // Posting _day2 moves its lines from pending to posted.
            TransactionManager.Post(_shop.ShopID, _day2, 999);

            DayTranStatusInfos month = new DayTranStatusInfos(new DateTime(_day1.Year, _day1.Month, 1));

            // 42 cells: six weeks of seven days.
            Assert.Equal(42, month.Count);
            ShopDayTranStatusInfo pending = month.First(d => d.TransactionDate == _day1).ShopDays.Find(_shop);
            ShopDayTranStatusInfo posted = month.First(d => d.TransactionDate == _day2).ShopDays.Find(_shop);
            Assert.Equal(4, pending.PendingCount);
            Assert.Equal(0, pending.PostedCount);
            Assert.Equal(0, posted.PendingCount);
            Assert.Equal(4, posted.PostedCount);
            // Pending and posted days get different descriptions.
            Assert.NotEqual(pending.GetDescription(), posted.GetDescription());
            // Nothing was imported for the day before _day1, so the shop is missing on that day.
            Assert.True(month.First(d => d.TransactionDate == _day1.AddDays(-1)).HasMissingShops);
        }

        [Fact]
        public void CalendarShowsTheLastDayOfItsSixWeeks()
        {
            DateTime monthStart = new DateTime(_day1.Year, _day1.Month, 1).AddMonths(-1);
            // The last of the 42 cells is start + 41 days, which falls after the end of the month.
            DateTime lastDay = TransactionManager.GetMonthCalendarStart(monthStart).AddDays(41);
            Import(new[] { lastDay }, 20);

            DayTranStatusInfos month = new DayTranStatusInfos(monthStart);

            Assert.Equal(lastDay, month[41].TransactionDate);
            // That last cell still picks up the day's four pending lines.
            Assert.Equal(4, month[41].ShopDays.Find(_shop).PendingCount);
        }
    }
}
