using System.Drawing;
using System.Windows.Forms;
using Obtaza.PrideLia.UI.Controls;

namespace Obtaza.PrideLia.UI.Forms
{
    /// <summary>Asks for one text: OK returns DialogResult.OK with the text in InputText.</summary>
    public class TextInputForm : Form
    {
        private readonly Label _promptLabel = new Label();
        private readonly TextBox _inputTextBox = new TextBox();
        private readonly DialogButtonPanel _dialogButtonPanel = new DialogButtonPanel();

        public TextInputForm()
        {
            _promptLabel.Dock = DockStyle.Top;
            _promptLabel.Height = 30;
            _inputTextBox.Multiline = true;
            _inputTextBox.ScrollBars = ScrollBars.Vertical;
            _inputTextBox.Dock = DockStyle.Fill;
            _dialogButtonPanel.ButtonLayout = DialogButtonPanelLayoutEnum.OkCancel;
            _dialogButtonPanel.ButtonClick += delegate(object sender, DialogButtonPanelClickEventArgs e)
            {
                if (e.Button == DialogButtonEnum.Ok) DialogResult = DialogResult.OK;
            };
            Controls.Add(_inputTextBox);
            Controls.Add(_promptLabel);
            Controls.Add(_dialogButtonPanel);
            ClientSize = new Size(420, 200);
            StartPosition = FormStartPosition.CenterParent;
        }

        public string InputText
        {
            get { return _inputTextBox.Text; }
        }

        public void InitializeForm(string title, string prompt, int maxLength)
        {
            Text = title;
            _promptLabel.Text = prompt;
            _inputTextBox.MaxLength = maxLength;
        }
    }
}
