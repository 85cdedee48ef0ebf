namespace Obtaza.PrideLia.Retail
{
    /// <summary>
    /// Values are stored IDs: 2 is unused, and link validation casts type IDs directly to this
    /// enum.
    /// </summary>
    public enum TransactionTypeEnum
    {
        None = 0,
        Sales = 1,
        Receipt = 3
    }
}
