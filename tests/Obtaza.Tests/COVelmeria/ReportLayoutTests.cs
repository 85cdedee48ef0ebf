/*
 * Checks that a profit and loss layout built in memory, with one group, one item, one extra
 * nominal code range and one month column, is stored in full by a second Update after the first
 * one throws. The base class creates a new database for each test and deletes its folder in
 * Dispose, so the final Fetch reads only what this test saved.
 */
using System;
using Obtaza.PrideLia.COVelmeria;
using Obtaza.PrideLia.COVelmeria.ObjectStore.BusinessObjects;
using Xunit;

namespace Obtaza.Tests.COVelmeria
{
    /// <summary>
    /// Tests in the same xUnit collection do not run in parallel. This matters because the base
    /// class sets static shell state such as Component.DataServer.
    /// </summary>
    [Collection("Shell component")]
    public class ReportLayoutTests : COVelmeriaTestBase
    {
        [Fact]
        public void LayoutIsSavedWithGroupsItemsRangesAndColumnsWhenRetriedAfterAFailedSave()
        {
            NLReport report = new NLReports().AddNew(ReportTypeEnum.ProfitAndLoss);
            report.Name = "Sales only";
            NLReportGroup group = report.Groups.AddNew();
            group.GroupName = "Sales";
            group.AddSubTotal = true;
            NLReportGroupItem item = group.Items.AddNew();
            item.ItemName = "Food and Drink";
            item.ItemType = ReportItemType.RevenueAssets;
            NLReportGroupItemRange range = item.Ranges.AddNew();
            range.NominalCodeLow = "4010";
            range.NominalCodeHigh = "4099";
            NLReportColumn column = report.Columns.AddNew();
            column.Title = "Month";
            column.PeriodType = PeriodTypeEnumX.Month;
            column.ValueType = ValueTypeEnum.Actual;
            column.ValueYearType = ValueYearEnum.Current;
            // An item without nominal codes fails the save after the report and group were
            // written; the rolled-back save is retried once the codes are entered.
            Assert.ThrowsAny<Exception>(() => report.Update());
            item.NominalCodeLow = "4000";
            item.NominalCodeHigh = "4009";
            report.Update();

            // The assertions compare 4009, the item's own high code, with 4099, the range's high
            // code, to show that both rows were stored.
            NLReport saved = NLReports.Fetch(report.ReportID);
            Assert.Equal("Sales only", saved.Name);
            Assert.Equal("Sales", saved.Groups.First.GroupName);
            Assert.Equal("4009", saved.Groups.First.Items.First.NominalCodeHigh);
            Assert.Equal("4099", saved.Groups.First.Items.First.Ranges.First.NominalCodeHigh);
            Assert.Equal(PeriodTypeEnumX.Month, saved.Columns.First.PeriodType);
        }
    }
}
