/*
 * Which year's values a report column uses.
 */
namespace Obtaza.PrideLia.COVelmeria
{
    #region ValueYearEnum

    public enum ValueYearEnum
    {
        Current,
        Previous,
        AllPeriodsToDate,
    }

    #endregion
}
