/*
 * Declares the delegate for refresh click events, which carry plain EventArgs.
 */
using System;

namespace Obtaza.PrideLia.UI.Controls {
  #region delegate RefreshClickEventHandler
  public delegate void RefreshClickEventHandler(object sender, EventArgs e);
  #endregion  // delegate RefreshClickEventHandler
}
