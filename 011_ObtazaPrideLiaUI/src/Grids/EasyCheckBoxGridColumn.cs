/*
 * Declares the delegate for check-box column clicks: a sender plus plain EventArgs.
 */
using System;

namespace Obtaza.PrideLia.UI.Grids {
  #region delegate EasyCheckBoxColumnClickEventHandler
  public delegate void EasyCheckBoxColumnClickEventHandler(object sender, EventArgs e);
  #endregion  // delegate EasyCheckBoxColumnClickEventHandler
}
