using System;
using System.ComponentModel;

namespace Obtaza.PrideLia.UI.Forms {
  #region delegate SettingsFormSaveButtonClickedEventHandler(sender, e)
  /// <summary>Event handler delegate for the SettingsFormSaveButtonClickedEventHandler event.</summary>
  public delegate void SettingsFormSaveButtonClickedEventHandler(object sender, EventArgs e);
  #endregion  // delegate SettingsFormSaveButtonClickedEventHandler(sender, e)

  #region delegate SettingsFormCancelButtonClickedEventHandler(sender, e)
  /// <summary>Event handler delegate for the SettingsFormCancelButtonClickedEventHandler event.</summary>
  public delegate void SettingsFormCancelButtonClickedEventHandler(object sender, CancelEventArgs e);
  #endregion  // delegate SettingsFormCancelButtonClickedEventHandler(sender, e)
}
