/*
 * Report value kinds: actual, budget, and two variances.
 */
namespace Obtaza.PrideLia.COVelmeria
{
    #region ValueTypeEnum

    public enum ValueTypeEnum
    {
        Actual,
        Budget,
        VarianceYear,
        VarianceBudget
    }

    #endregion
}
