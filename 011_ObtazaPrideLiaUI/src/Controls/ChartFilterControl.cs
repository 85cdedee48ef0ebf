using System;
using System.Windows.Forms;
using DevExpress.XtraEditors;

namespace Obtaza.PrideLia.UI.Controls
{
    /// <summary>The strip above a chart: an optional choice box and a Refresh button that raises RefreshClick.</summary>
    public class ChartFilterControl : UserControlBase
    {
        private readonly ComboBoxEdit _comboBox = new ComboBoxEdit();
        private readonly SimpleButton _refreshButton = new SimpleButton();

        public event RefreshClickEventHandler RefreshClick;

        public ChartFilterControl()
        {
            _refreshButton.Text = "Refresh";
            _refreshButton.Dock = DockStyle.Right;
            _refreshButton.Click += delegate { if (RefreshClick != null) RefreshClick(this, EventArgs.Empty); };
            _comboBox.Dock = DockStyle.Left;
            Controls.Add(_comboBox);
            Controls.Add(_refreshButton);
            Height = 26;
        }

        public void InitializeControl(bool showComboBox)
        {
            _comboBox.Visible = showComboBox;
        }
    }
}
