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
        Receipt = 3,
        // The names the screens use: Any applies no type filter, Credit is a sales link (credited
        // to a nominal), Lodgement and ForeignSoftwareCurrency are receipt links (to a bank).
        Any = None,
        Credit = Sales,
        Lodgement = Receipt,
        ForeignSoftwareCurrency = Receipt
    }
}
