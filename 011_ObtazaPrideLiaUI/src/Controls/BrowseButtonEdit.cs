using System.Windows.Forms;
using DevExpress.XtraEditors;
using DevExpress.XtraEditors.Controls;

namespace Obtaza.PrideLia.UI.Controls
{
    /// <summary>
    /// A text box with a button that picks a file or a folder (BrowseType) and puts its path in
    /// the text.
    /// </summary>
    public class BrowseButtonEdit : ButtonEdit
    {
        #region Fields
        private BrowseButtonEditTypeEnum _browseType;
        private string _filter;
        private string _title;
        #endregion

        public BrowseButtonEdit()
        {
            ButtonClick += new ButtonPressedEventHandler(BrowseButtonEdit_ButtonClick);
        }

        #region Properties
        public BrowseButtonEditTypeEnum BrowseType
        {
            get { return _browseType; }
            set { _browseType = value; }
        }

        /// <summary>The file dialog's filter, e.g. "CSV Files (*.csv)|*.csv".</summary>
        public string Filter
        {
            get { return _filter; }
            set { _filter = value; }
        }

        public string Title
        {
            get { return _title; }
            set { _title = value; }
        }

        /// <summary>Gets or sets whether the path can only be picked, not typed.</summary>
        public bool ReadOnly
        {
            get { return Properties.ReadOnly; }
            set { Properties.ReadOnly = value; }
        }
        #endregion

        #region Event handlers
        private void BrowseButtonEdit_ButtonClick(object sender, ButtonPressedEventArgs e)
        {
            if (_browseType == BrowseButtonEditTypeEnum.BrowseFolders)
            {
                using (FolderBrowserDialog dialog = new FolderBrowserDialog())
                {
                    dialog.Description = _title;
                    dialog.SelectedPath = Text;
                    if (dialog.ShowDialog(FindForm()) == DialogResult.OK) Text = dialog.SelectedPath;
                }
            }
            else
            {
                using (OpenFileDialog dialog = new OpenFileDialog())
                {
                    dialog.Title = _title;
                    if (!string.IsNullOrEmpty(_filter)) dialog.Filter = _filter;
                    dialog.FileName = Text;
                    if (dialog.ShowDialog(FindForm()) == DialogResult.OK) Text = dialog.FileName;
                }
            }
        }
        #endregion
    }
}
