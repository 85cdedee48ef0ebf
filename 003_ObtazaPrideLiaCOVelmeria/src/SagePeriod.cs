/*
 * Describes one accounting period from its start date. Periods up to 12 last one calendar month
 * and are named after their start month, while any later period runs 99 years and is named FUTURE.
 * Year is the start date's calendar year, and IsCurrentOrPrevious checks a given year against both
 * Year and the year before through NLBudgetInfo.
 */
using System;
using Obtaza.PrideLia.COVelmeria.ObjectStore.BusinessObjects;

namespace Obtaza.PrideLia.COVelmeria
{
    public class SagePeriod
    {
         public SagePeriod(DateTime startDate, int periodNo)
        {
            _periodNo = periodNo;
            _periodStartDate = startDate;
            _year = startDate.Year;

            // The end is the day before the same day of the next month; e.g. a period starting on
            // the 1st of a 30-day month ends on the 30th.
            if (periodNo < 13)
            {
                _periodEndDate = _periodStartDate.AddMonths(1).AddDays(-1);
                // MMMM gives the full month name in the current culture.
                _periodName = startDate.ToString("MMMM");
            }
            else
            {
                _periodEndDate = _periodStartDate.AddYears(99).AddDays(-1);
                _periodName = "FUTURE";
            }
        }

        public override string ToString()
        {
            return _periodName;
        }

        public bool IsCurrentOrPrevious(int year)
        {
            if (NLBudgetInfo.IsCurrentYear(year, Year)) { return true; }
            if (NLBudgetInfo.IsPreviousYear(year, PreviousYear)) { return true; }
            return false;
        }

		#region CONSTANTS
		public const string FIELD_PeriodNo = "PeriodNo"; //Integer (2)
		public const string FIELD_PeriodName = "PeriodName"; //string
		public const string FIELD_PeriodStartDate = "PeriodStartDate"; //datetime
		public const string FIELD_PeriodEndDate = "PeriodEndDate"; //datetime
		#endregion

		#region VARIABLES
		private int _periodNo;
        private int _year;
        private string _periodName;
        private DateTime _periodStartDate;
        private DateTime _periodEndDate;
		#endregion

		#region PROPERTIES
        public int PeriodNo
        {
            get { return _periodNo; }
        }

        public int Year
        {
            get { return _year; }
        }

        public int PreviousYear
        {
            get { return _year - 1; }
        }

		public string PeriodName
		{
            get { return _periodName; }
            
		}
        
		public DateTime PeriodStartDate
		{
            get { return _periodStartDate; }
            
		}

        public DateTime PeriodEndDate
        {
            get { return _periodEndDate; }

        }
		#endregion
    }
}
