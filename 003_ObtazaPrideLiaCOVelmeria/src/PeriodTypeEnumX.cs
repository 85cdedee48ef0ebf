namespace Obtaza.PrideLia.COVelmeria
{
    #region PeriodTypeEnumX

    /// <summary>
    /// Numeric values are Month 0, Quarter 1, PeriodToDateMonth 3, PeriodToDateQuarter 4,
    /// PeriodToDateYear 5, CostOverSalesRatio 6 and YearToDateCalc 7. No member has the value 2.
    /// </summary>
    public enum PeriodTypeEnumX
    {
        /// <summary>
        /// Retrieve values from current or previous year for current or 
        /// previous Month  
        /// </summary>
        Month,

        /// <summary>
        /// Retrieve values from current or previous year for current or 
        /// previous Quarter 
        /// </summary>
        Quarter,

        /// <summary>
        /// Retrieve values from current or previous year for current 
        /// Month and previous Month 
        /// </summary>
        PeriodToDateMonth = 3,

        /// <summary>
        /// Retrieve values from current or previous year for current 
        /// Quarter and previous Quarter 
        /// </summary>
        PeriodToDateQuarter,

        /// <summary>
        /// Retrieve values from current or previous year for current 
        /// Year and previous Month   
        /// </summary>
        PeriodToDateYear,

        /// <summary>
        /// Calculate ratio between previous month input value and current 
        /// month input value for current and previous Year 
        /// </summary>
        CostOverSalesRatio,

        /// <summary>
        /// Calculate the year to date total for the previous Year and 
        /// current Year 
        /// </summary>
        YearToDateCalc
    }

    #endregion
}
