/*
 * Description: Budget info at nominal code level.
 */
using System;
using System.Data;
using Obtaza.PrideLia.COVelmeria.PersistentObjects;
using Obtaza.SageLine50;
using SageDataObject280;
using static SageL50Shell.Core.Component;

namespace Obtaza.PrideLia.COVelmeria.ObjectStore.BusinessObjects
{
    /// <summary>
    /// Budget info at nominal code level.
    /// </summary>
    [Serializable]
    public class NLBudgetInfo : PersistentNLBudgetInfo
    {
        /// <summary>
        /// Builds one nominal-level row of actual and budget figures from one of three sources: a
        /// Sage nominal record with a period, a budget DataRow, or a transaction split DataRow.
        /// Each load fills the inherited persistent fields. IsEqual tests whether a budget row
        /// matches this object's code, department, period and year pair, and RefreshBudgetInfo adds
        /// that row's ACTUAL and BUDGET into the current or previous-year totals. VarianceYear and
        /// VarianceBudget are worked out from those totals each time they are read. Update sets the
        /// sync user, a year-period key and a transaction date, then persists through the base
        /// class.
        /// </summary>
        public const string FIELD_VarianceYear = "VarianceYear";
        public const string FIELD_VarianceBudget = "VarianceBudget";

        /// <summary>
        /// Re-declared with new so callers of this class see read-only values; the load methods
        /// write them through base.
        /// </summary>
        public new int NominalCode
        {
            get { return base.NominalCode; }
        }

        /// <summary>
        /// Gets nominal code name.
        /// </summary>
        public new string NominalCodeName
        {
            get { return base.NominalCodeName; }
        }

		/// <summary>
		/// Gets department code.
		/// </summary>
        public new string Department
        {
            get { return base.Department; }
        }

        /// <summary>
        /// Gets department name.
        /// </summary>
        public new string DepartmentName
        {
            get { return base.DepartmentName; }
        }

		/// <summary>
		/// Gets period number.
		/// </summary>
        public new int Period
        {
            get { return base.Period; }
        }

		/// <summary>
		/// Gets year.
		/// </summary>
        public new int Year
        {
            get { return base.Year; }
        }

        /// <summary>
        /// Gets previous year.
        /// </summary>
        public int PreviousYear
        {
            // RefreshBudgetInfo and IsEqual use this value to route a budget row into the
            // previous-year totals.
            get { return Year - 1; }
        }

        /// <summary>
        /// Gets year balance variance.
        /// </summary>
        public decimal VarianceYear
        {
            get
            {
                // Calculate variance difference.
                if (CurrentActual > 0)
                {
                    return Convert.ToDecimal(CurrentActual - PreviousActual);
                }

                return Convert.ToDecimal(CurrentActual + PreviousActual);
            }
        }

        /// <summary>
        /// Gets period balance variance.
        /// </summary>
        public decimal VarianceBudget
        {
            get
            {
                // Calculate variance difference.
                if (CurrentActual > 0)
                {
                    return Convert.ToDecimal(CurrentActual - CurrentBudget);
                }

                return Convert.ToDecimal(CurrentActual + CurrentBudget);

            }
        }

        /// <summary>
        /// Loads from Sage Nominal Raw object.
        /// </summary>
        /// <param name="nominalRecord">Sage Nominal Raw object.</param>
        public void LoadFromSageObject(NominalRecord nominalRecord, SagePeriod period)
        {
            // Department stays empty here, so IsEqual skips its department check for rows loaded
            // this way.
            base.Period = period.PeriodNo;
            base.Year = period.Year;
            base.NominalCode = Convert.ToInt32(nominalRecord.Fields["ACCOUNT_REF"].Value);
            base.NominalCodeName = nominalRecord.Fields["NAME"].Value.ToString();
            base.Department = string.Empty;
            base.DepartmentName = string.Empty;
            Balance = Convert.ToDecimal(nominalRecord.Fields["BALANCE"].Value);

            // Periods 1 to 12 read that month's fields, so period 3 reads BALANCE_MTH3 and
            // PRIOR_YR_MTH3; any higher period reads the future and brought-forward balances.
            if (period.PeriodNo <= 12)
            {
                // 1 - 12
                CurrentActual = Convert.ToDecimal(nominalRecord.Fields["BALANCE_MTH" + period.PeriodNo.ToString()].Value);

                CurrentBudget = GetBudget(nominalRecord, period.PeriodNo, period.Year);

                PreviousActual = Convert.ToDecimal(nominalRecord.Fields["PRIOR_YR_MTH" + period.PeriodNo.ToString()].Value);

                PreviousBudget = GetBudget(nominalRecord, period.PeriodNo, period.PreviousYear);
            }
            else
            {
                // 13, Adjustment
                CurrentActual = Convert.ToDecimal(nominalRecord.Fields["BALANCE_FUTURE"].Value);

                CurrentBudget = GetBudget(nominalRecord, period.PeriodNo, period.Year);

                PreviousActual = Convert.ToDecimal(nominalRecord.Fields["BALANCE_BF"].Value);

                PreviousBudget = GetBudget(nominalRecord, period.PeriodNo, period.PreviousYear);
            }

            // Zero marks a nominal-sourced row; Update then builds TranDate straight from Year.
            BudgetTypeID = 0;
        }

        private decimal GetBudget(NominalRecord nominalRecord, int period, int year)
        {
            try
            {
                // Period 13 yields a zero budget without calling Sage.
                if (period == 13)   // COA doesn't support 13.
                {
                    return 0;
                }

                // Turns the one-based period into the index passed to Sage, so period 1 becomes 0.
                period--;

                return Convert.ToDecimal(nominalRecord.GetBudget(Convert.ToInt16(period), Convert.ToInt16(year)));
            }
            catch (Exception)
            {
                // Any failure, including an Int16 overflow during conversion, reads as a zero
                // budget instead of stopping the load.
                return 0;
            }
        }

		/// <summary>
		/// Loads from Sage budget raw object.
		/// </summary>
		/// <param name="budgetRecord">Sage Budget Raw.</param>
        public void LoadFromSageObject(DataRow budgetRecord)
        {
            base.Period = Convert.ToInt32(budgetRecord["PERIOD"]);
            base.Year = Convert.ToInt32(budgetRecord["YEAR"]);

            // A row with an empty ACCOUNT_REF gets code 0 and a placeholder name, which skips the
            // Sage name lookup.
            if (string.IsNullOrEmpty(budgetRecord["ACCOUNT_REF"].ToString()))
            {
                base.NominalCode = 0;
                base.NominalCodeName = "UNKNONW";
            }
            else
            {
                base.NominalCode = Convert.ToInt32(budgetRecord["ACCOUNT_REF"]);
                base.NominalCodeName = MySage.GetNominalCode(budgetRecord["ACCOUNT_REF"].ToString()).Fields["NAME"].Value.ToString();
            }

            base.Department = budgetRecord["ANALYSIS_ID"].ToString();
            base.DepartmentName = ComponentManager.GetShopNameByDepartment(Department);

            // Actuals are taken from budget rows only when ReportingDataSourceID is 0.
            if (ComponentManager.ParameterInfo.ReportingDataSourceID == 0)
            {
                Balance = Convert.ToDecimal(budgetRecord["ACTUAL"]);
            }

            BudgetTypeID = 1;

            // Year was just read from this same row, so the first row always lands in the
            // current-year totals.
            RefreshBudgetInfo(budgetRecord);
        }

        public void RefreshBudgetInfo(DataRow budgetRecord)
        {
            // Amounts are added rather than assigned, so passing the same row twice counts it
            // twice. A row whose YEAR is neither Year nor PreviousYear changes nothing.
            if (IsCurrentYear(Convert.ToInt32(budgetRecord["YEAR"]), Year))
            {
                if (ComponentManager.ParameterInfo.ReportingDataSourceID == 0)
                {
                    CurrentActual = CurrentActual + Convert.ToDecimal(budgetRecord["ACTUAL"]);
                }

                CurrentBudget = CurrentBudget + Convert.ToDecimal(budgetRecord["BUDGET"]);
            }
            else if (IsPreviousYear(Convert.ToInt32(budgetRecord["YEAR"]), PreviousYear))
            {
                if (ComponentManager.ParameterInfo.ReportingDataSourceID == 0)
                {
                    PreviousActual = PreviousActual + Convert.ToDecimal(budgetRecord["ACTUAL"]);
                }

                PreviousBudget = PreviousBudget + Convert.ToDecimal(budgetRecord["BUDGET"]);
            }
        }

        public bool IsEqual(DataRow budgetRecord)
        {
            // Compare department.
            if (!string.IsNullOrEmpty(Department) && Department != budgetRecord["ANALYSIS_ID"].ToString())
            {
                return false;
            }

            // Compare nominal code.
            if (budgetRecord["ACCOUNT_REF"].ToString() != NominalCode.ToString())
            {
                return false;
            }

            // Compare period.
            if (Convert.ToInt32(budgetRecord["PERIOD"]) != Period)
            {
                return false;
            }

            // A row for either this Year or the year before counts as a match, which lets one
            // object collect both years' figures.
            if (!IsCurrentYear(Convert.ToInt32(budgetRecord["YEAR"]), Year) && !IsPreviousYear(Convert.ToInt32(budgetRecord["YEAR"]), PreviousYear))
            {
                return false;
            }

            return true;
        }


        /// <summary>
        /// Loads from Sage split record.
        /// </summary>
        /// <param name="splitRecord">Split record.</param>
        public void LoadFromSplitRecord(DataRow splitRecord)
        {
            TranDate = Convert.ToDateTime(splitRecord["DATE"]);
            TranNumber = Convert.ToInt32(splitRecord["TRAN_NUMBER"]);
            TranType = splitRecord["TYPE"].ToString().ToUpper();
            TranReference = splitRecord["DETAILS"].ToString();

            // The period number comes from the transaction month through the period table, not
            // from the record.
            base.Period = SageService.Periods.GetPeriodByMonth(TranDate.Month).PeriodNo;
            base.Year = TranDate.Year;
            base.NominalCode = Convert.ToInt32(splitRecord["NOMINAL_CODE"]);
            base.NominalCodeName = SageService.GetNominalName(NominalCode);
            base.Department = splitRecord["DEPT_NUMBER"].ToString().Trim();
            base.DepartmentName = splitRecord["DEPT_NAME"].ToString();

            decimal budget = Convert.ToDecimal(splitRecord["NET_AMOUNT"]);
            string tranType = splitRecord["TYPE"].ToString().ToUpper();

            // Amounts on JD and JC types are negated, so a NET_AMOUNT of 250 on a JC line adds
            // -250.
            if (tranType == "JD" || tranType == "JC")
            {
                budget = -budget;
            }

            // This adds onto any existing Balance, so repeated calls on one object keep a running
            // total, and CurrentActual follows that total.
            Balance = Balance + budget;

            CurrentActual = Balance;
            CurrentBudget = 0;

            BudgetTypeID = 1;
        }

        /// <summary>
        /// Updates this object.
        /// </summary>
        /// <param name="syncTime">The last sync time.</param>
        public void Update(DateTime syncTime)
        {
            // SyncDate is set before the save so that it is stored with the row.
            SyncDate = syncTime;
            Update();
        }

        /// <summary>
        /// Updates this object.
        /// </summary>
        public override void Update()
        {
            // Cuts the reference to the column's maximum length so it fits the persisted field.
            if (TranReference.Length > _tranReference.MaxLength)
            {
                TranReference = TranReference.Substring(0, _tranReference.MaxLength);
            }

            SyncBy = SageApplication.SageUserName;

            // The key is built only when it is still 0, so an existing key is kept. For example,
            // Year 2023 and Period 4 give "202304", stored as 202304.
            if (YearPeriod == 0)
            {
                YearPeriod = Convert.ToInt32(string.Format("{0}{1}", Year.ToString("0000"), Period.ToString("00")));
            }

            // Only for New Instance.
            if (TranDate <= new DateTime(1901, 1, 1))
            {
                // When the financial year does not start in January, a budget row's year is its
                // financial year, so the year comes from the period's start date, moved by the
                // record's year relative to the current financial year; nominal rows carry the
                // period's own calendar year.
                if (SageService.FinancialYearMonthStart != 1 && Period < 13 && BudgetTypeID == 1)
                {
                    // For example, with a financial year starting in 2023, a period starting in
                    // January 2024 and a row Year of 2023, the offset is 0 and the date is 1
                    // January 2024.
                    TranDate = new DateTime(SageService.Periods.GetPeriod(Period).PeriodStartDate.Year + (Year - SageService.FinancialYearStartDate.Year), 
                        SageService.Periods.GetPeriod(Period).PeriodStartDate.Month, 1);
                }
                else
                {
                    // For example, Year 2023 and a period starting in April give 1 April 2023.
                    TranDate = new DateTime(Year, SageService.Periods.GetPeriod(Period).PeriodStartDate.Month, 1);
                }
            }
            
            base.Update();
        }

        /// <summary>
        /// Plain equality checks, kept apart so IsEqual and RefreshBudgetInfo apply the same year
        /// test.
        /// </summary>
        public static bool IsCurrentYear(int year, int currentYear)
        {
            return year == currentYear;
        }

        public static bool IsPreviousYear(int year, int previousYear)
        {
            return year == previousYear;
        }
    }
}
