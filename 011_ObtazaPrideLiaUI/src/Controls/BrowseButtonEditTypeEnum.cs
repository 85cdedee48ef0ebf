/*
 * Defines the two browse modes: picking files or picking folders.
 */
using System.Windows.Forms;

using DevExpress.XtraEditors;
using DevExpress.XtraEditors.Controls;

namespace Obtaza.PrideLia.UI.Controls {
  public enum BrowseButtonEditTypeEnum {
    BrowseFiles,
    BrowseFolders,
    /// <summary>
    /// Alias with the same value as BrowseFiles.
    /// </summary>
    OpenFile = BrowseFiles,
  }
}
