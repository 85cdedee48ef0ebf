using System.Drawing;
using System.Windows.Forms;
using Obtaza.PrideLia.Resources;

namespace Obtaza.PrideLia.UI.Forms
{
    /// <summary>Shows an error message in a window whose text can be read in full and copied.</summary>
    public class AdvancedErrorMessageForm : Form
    {
        private readonly TextBox _messageTextBox = new TextBox();
        private readonly Button _okButton = new Button();

        public AdvancedErrorMessageForm()
        {
            _messageTextBox.Multiline = true;
            _messageTextBox.ReadOnly = true;
            _messageTextBox.ScrollBars = ScrollBars.Vertical;
            _messageTextBox.Dock = DockStyle.Fill;
            _okButton.Text = "OK";
            _okButton.DialogResult = DialogResult.OK;
            _okButton.Dock = DockStyle.Bottom;
            Controls.Add(_messageTextBox);
            Controls.Add(_okButton);
            AcceptButton = _okButton;
            ClientSize = new Size(460, 220);
            StartPosition = FormStartPosition.CenterScreen;
            Text = "Error";
            Icon = Icons.Symbol_Error;
        }

        /// <summary>Shows the message and waits for the user to close it.</summary>
        public static void HandleHerror(string message)
        {
            using (AdvancedErrorMessageForm form = new AdvancedErrorMessageForm())
            {
                form._messageTextBox.Text = message;
                form.ShowDialog();
            }
        }
    }
}
