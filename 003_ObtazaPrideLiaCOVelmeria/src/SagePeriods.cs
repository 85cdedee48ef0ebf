/*
 * Builds the thirteen periods of the financial year that starts at
 * SageService.FinancialYearStartDate, and looks periods up by number or by start month.
 */
using System;
using System.Collections.Generic;
using Obtaza.PrideLia.COVelmeria.ObjectStore.BusinessObjects;

namespace Obtaza.PrideLia.COVelmeria
{
    /// <summary>
    /// List of periods.
    /// </summary>
    public class SagePeriods : List<SagePeriod>
    {
        /// <summary>
        /// Constructors
        /// </summary>
        public SagePeriods()
        {
            // Periods 1 to 12 cover consecutive months; period 13 starts a year after period 1 and
            // is the open-ended FUTURE period.
            DateTime dt = SageService.FinancialYearStartDate;

            for (int c = 1; c < 14; c++)
            {
                Add(new SagePeriod(dt, c));
                dt = dt.AddMonths(1);
            }
        }

        public int GetYear(int period)
        {
            foreach (SagePeriod sp in this)
            {
                if (sp.PeriodNo == period)
                {
                    DateTime dt = sp.PeriodStartDate;
                    return dt.Year;
                }
            }
            // 0 means that no period has that number.
            return 0;
        }

        public SagePeriod GetPeriod(int period)
        {
            foreach (SagePeriod sp in this)
            {
                if (sp.PeriodNo == period)
                {
                    return sp;
                }
            }
            return null;
        }

        /// <summary>
        /// Period 13 starts in the same month as period 1, so list order makes that month return
        /// period 1; the result is null when no period starts in the month.
        /// </summary>
        public SagePeriod GetPeriodByMonth(int month)
        {
            foreach (SagePeriod sp in this)
            {
                if (sp.PeriodStartDate.Month == month)
                {
                    return sp;
                }
            }
            return null;
        }
         
    }
}
