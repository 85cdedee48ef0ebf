namespace Obtaza.PrideLia.COVelmeria
{
    #region ReportingDataSources

    /// <summary>
    /// Values of SysParameter.ReportingDataSourceID: where the departmental figures come from.
    /// </summary>
    public enum ReportingDataSources
    {
        /// <summary>
        /// Sage departmental budgets (FINANCIAL_BUDGET)
        /// </summary>
        Budgets = 0,

        /// <summary>
        /// Sage transaction splits (AUDIT_SPLIT)
        /// </summary>
        SourceLedger = 1
    }

    #endregion
}
