using Obtaza.PrideLia.COVelmeria;
using Obtaza.PrideLia.COVelmeria.ObjectStore.BusinessObjects;
using Xunit;

namespace Obtaza.Tests.COVelmeria
{
    [Collection("Shell component")]
    public class SageDataLoadTests : COVelmeriaTestBase
    {
        [Fact]
        public void NominalBalancesAndDepartmentBudgetsAreStored()
        {
            LoadSageData();

            SagePeriod period = LastPostedPeriod;
            NLBudgetInfos nominal = new NLBudgetInfos();
            nominal.LoadByBudgetType(0, null);
            NLBudgetInfos departmental = new NLBudgetInfos();
            departmental.LoadByBudgetType(1, null);
            NLBudgetInfo drinkSales = null;
            foreach (NLBudgetInfo info in nominal)
                if (info.NominalCode == 4010 && info.Period == period.PeriodNo) drinkSales = info;

            Assert.NotNull(drinkSales);
            // Sales are credits, so the nominal balance is minus the net amount of the splits.
            Assert.Equal(-SumOfSplits("4010", null, period), drinkSales.CurrentActual);
            Assert.Contains(departmental, i => i.Department == "1" && i.NominalCode == 4010 && i.CurrentBudget == 9000m);
            // Each nominal row is dated at the start of its period, also in the months after December.
            foreach (NLBudgetInfo info in nominal)
                if (info.Period < 13) Assert.Equal(SageService.Periods.GetPeriod(info.Period).PeriodStartDate, info.TranDate);
        }
    }
}
