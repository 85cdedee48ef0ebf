namespace Obtaza.PrideLia.UI {
  /// <summary>
  /// All is the first member, so it has value 0 and is what a default or uninitialised filter
  /// holds.
  /// </summary>
  public enum ApplicationComponentFilter {
    /// <summary>All (Envisage, Others)</summary>
    All         ,

    /// <summary>Envisage Components</summary>
    Envisage    ,
    
    /// <summary>All other Components</summary>
    Others      ,
  }  // public enum ApplicationComponentFilter
}  // namespace Obtaza.PrideLia.UI
