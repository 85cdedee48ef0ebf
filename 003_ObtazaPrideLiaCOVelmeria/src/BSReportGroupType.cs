namespace Obtaza.PrideLia.COVelmeria
{
    #region BSReportGroupType

    /// <summary>
    /// Group values run 1 to 5. Totals jump to 90, 91 and 99, and NetCurrentAssets and
    /// TotalNetAssets take 100 and 101.
    /// </summary>
    public enum BSReportGroupType
    {
        /// <summary>
        /// First entry in list of combo box
        /// </summary>
        None = 0,

        /// <summary>
        /// Used by Balance Sheet Report only
        /// </summary>
        FixedAssets = 1,

        /// <summary>
        /// Used by Balance Sheet Report only
        /// </summary>
        CurrentAssets,

        /// <summary>
        /// Used by Balance Sheet Report only
        /// </summary>
        CurrentLiabilities,

        /// <summary>
        /// Used by Balance Sheet Report only
        /// </summary>
        LongTermLiabilities,

        /// <summary>
        /// Used by Balance Sheet Report only
        /// </summary>
        CapitalAndReserve,

        /// <summary>
        /// Used by Balance Sheet Report only
        /// </summary>
        AssetsTotal = 90,

        /// <summary>
        /// Used by Balance Sheet Report only
        /// </summary>
        LiablitiesTotal,

        /// <summary>
        /// Used by Balance Sheet Report only
        /// </summary>
        GrandTotal = 99,

        /// <summary>
        /// Used by Balance Sheet Report only
        /// </summary>
        NetCurrentAssets = 100,

        /// <summary>
        /// Used by Balance Sheet Report only
        /// </summary>
        TotalNetAssets
    }

    #endregion
}
