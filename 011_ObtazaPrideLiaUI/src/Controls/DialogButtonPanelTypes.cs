using System.Windows.Forms;

namespace Obtaza.PrideLia.UI.Controls {
  #region enum DialogButtonEnum
  /// <summary>
  /// Members take implicit values 0 to 9 in the order listed, so inserting or reordering one shifts
  /// every later value.
  /// </summary>
  public enum DialogButtonEnum {
    Accept  ,
    Apply   ,
    Yes     ,
    Ok      ,
    Save    ,
    No      ,
    Cancel  ,
    Close   ,
    Abort   ,
    Retry   ,
    /// <summary> Same as Ok. </summary>
    OK = Ok,
  }  // public enum DialogButtonEnum
  #endregion  // enum DialogButtonEnum

  #region enum DialogButtonPanelLayoutEnum
  /// <summary> The different layouts of the DialogButtonPanel.
  ///   For any new Layout, always add to the end of this enumeration,
  ///   so that it wont breaking any older calling code that mapped
  ///   the layout as an integer.
  /// </summary>
  public enum DialogButtonPanelLayoutEnum {
    /// <summary> Close Only. </summary>
    CloseOnly       ,
    /// <summary> Save Close. </summary>
    SaveClose       ,
    /// <summary> Save Cancel. </summary>
    SaveCancel      ,
    /// <summary> Yes No. </summary>
    YesNo           ,
    /// <summary> Yes Cancel. </summary>
    YesCancel       ,
    /// <summary> Yes No Cancel. </summary>
    YesNoCancel     ,
    /// <summary> Ok Cancel. </summary>
    OkCancel        ,
    /// <summary> Apply Close. </summary>
    ApplyClose      ,
    /// <summary> Apply Cancel. </summary>
    ApplyCancel     ,
    /// <summary> Accept Close. </summary>
    AcceptClose     ,
    /// <summary> Accept Cancel. </summary>
    AcceptCancel    ,
    /// <summary> Abort Retry Cancel. </summary>
    AbortRetryCancel,
    /// <summary> Ok Cancel (same as OkCancel). </summary>
    Right = OkCancel,
    /// <summary> Same as SaveCancel. </summary>
    SaveOrCancel = SaveCancel,
    /// <summary> Same as OkCancel. </summary>
    CancelOK = OkCancel,
    /// <summary> Same as CloseOnly. </summary>
    CloseButtonOnly = CloseOnly,
  }  // public enum DialogButtonPanelLayoutEnum
  #endregion  // enum DialogButtonPanelLayoutEnum

  #region delegate ButtonClickEventHandler
  /// <summary>
  /// The event args carry which button was pressed; handlers share this signature across all panel
  /// layouts.
  /// </summary>
  public delegate void ButtonClickEventHandler(object sender, DialogButtonPanelClickEventArgs e);
  #endregion  // delegate ButtonClickEventHandler
}
