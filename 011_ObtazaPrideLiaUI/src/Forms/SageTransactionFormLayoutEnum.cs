namespace Obtaza.PrideLia.UI.Forms {
  /// <summary>Form layout.</summary>
  public enum  SageTransactionFormLayoutEnum {
    /// <summary>
    /// ViewPending is 0, so a form whose layout is never set shows pending transactions read only.
    /// </summary>
    ViewPending   ,

    PostPending   ,

    ViewPosted    ,
  }  // public enum
}  // namespace Obtaza.PrideLia.UI.Forms
