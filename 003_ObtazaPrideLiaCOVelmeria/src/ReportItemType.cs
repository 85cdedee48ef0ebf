namespace Obtaza.PrideLia.COVelmeria
{
    #region ReportItemType

    /// <summary>
    /// Values 0 and 1 equal the indexes in ReportItemTypeComboBox. ProfitAndLoss (9) falls outside
    /// that list.
    /// </summary>
    public enum ReportItemType
    {
        /// <summary>
        /// First entry in list of combo box
        /// </summary>
        RevenueAssets = 0,

        /// <summary>
        /// Two and subsquent rows
        /// </summary>
        CostLiabilities,

        ProfitAndLoss = 9
    }

    #endregion
}
