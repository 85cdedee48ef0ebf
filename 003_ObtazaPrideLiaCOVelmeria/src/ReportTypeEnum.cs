namespace Obtaza.PrideLia.COVelmeria
{
    #region ReportTypeEnum

    /// <summary>
    /// ReportItemTypeComboBox tests only for ProfitAndLoss. Every other value gets the balance
    /// sheet labels.
    /// </summary>
    public enum ReportTypeEnum
    {
        /// <summary>
        /// First entry in list of combo box
        /// </summary>
        ProfitAndLoss,

        /// <summary>
        /// Last entry in list of combo box 
        /// </summary>
        BalanceSheet
    }

    #endregion
}
