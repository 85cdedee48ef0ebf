using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Obtaza.PrideLia.Resources;
using Obtaza.PrideLia.UI.Controls;

namespace Obtaza.PrideLia.UI.Forms
{
    /// <summary>
    /// The base of the settings windows: three pages and Save/Cancel (Close only when read-only).
    /// Save raises SettingsFormSaveButtonClicked and closes the window unless a handler throws;
    /// closing unsaved raises SettingsFormCancelButtonClicked, whose handlers may keep it open.
    /// </summary>
    public class SettingsFormBase : Form
    {
        #region Fields
        private readonly TabControl _tabControl = new TabControl();
        private readonly ImageList _tabImages = new ImageList();
        private readonly DialogButtonPanel _dialogButtonPanel = new DialogButtonPanel();
        private readonly string[] _pageTexts = { "Parameters", "Mappings", "Tax Mappings" };
        private bool _saved;
        #endregion

        public event SettingsFormSaveButtonClickedEventHandler SettingsFormSaveButtonClicked;
        public event SettingsFormCancelButtonClickedEventHandler SettingsFormCancelButtonClicked;

        #region Constructors
        public SettingsFormBase()
        {
            _tabImages.ImageSize = new Size(16, 16);
            _tabControl.ImageList = _tabImages;
            _tabControl.Dock = DockStyle.Fill;
            _dialogButtonPanel.ButtonClick += new ButtonClickEventHandler(dialogButtonPanel_ButtonClick);
            Controls.Add(_tabControl);
            Controls.Add(_dialogButtonPanel);
            Size = ComponentManager.GetScreenSize(ComponentManager.ScreenSizeEnum.Medium);
            StartPosition = FormStartPosition.CenterScreen;
        }
        #endregion

        #region Properties
        public Image TabPage2Image
        {
            set
            {
                _tabImages.Images.Add(value);
                _tabControl.TabPages[2].ImageIndex = _tabImages.Images.Count - 1;
            }
        }

        public string TabPage2Text
        {
            get { return _tabControl.TabPages[2].Text; }
            set { _tabControl.TabPages[2].Text = value; }
        }
        #endregion

        #region Methods
        public void InitializeControl(string title, Control page0, Control page1, Control page2, bool isReadOnly)
        {
            Text = title;
            Icon = Icons.PrideLiaionIcon;
            Control[] pages = { page0, page1, page2 };
            for (int i = 0; i < pages.Length; i++)
            {
                TabPage page = new TabPage(_pageTexts[i]);
                pages[i].Dock = DockStyle.Fill;
                page.Controls.Add(pages[i]);
                _tabControl.TabPages.Add(page);
            }
            _dialogButtonPanel.ButtonLayout = isReadOnly ? DialogButtonPanelLayoutEnum.CloseOnly : DialogButtonPanelLayoutEnum.SaveCancel;
        }

        protected override void OnFormClosing(FormClosingEventArgs e)
        {
            if (!_saved && SettingsFormCancelButtonClicked != null)
            {
                CancelEventArgs cancel = new CancelEventArgs();
                SettingsFormCancelButtonClicked(this, cancel);
                e.Cancel = cancel.Cancel;
            }
            base.OnFormClosing(e);
        }

        private void dialogButtonPanel_ButtonClick(object sender, DialogButtonPanelClickEventArgs e)
        {
            if (e.Button != DialogButtonEnum.Save) return;
            if (SettingsFormSaveButtonClicked != null) SettingsFormSaveButtonClicked(this, EventArgs.Empty);
            _saved = true;
            DialogResult = DialogResult.OK;
        }
        #endregion
    }
}
