using System.Drawing;
using System.Windows.Forms;

namespace PelreRex.UI.Forms
{
	/// <summary>
	/// Tells why the licence check failed. "Import Licence File..." closes it with Retry, so that the caller
	/// imports a licence file.
	/// </summary>
	public class LicenseErrorForm : Form
	{
		private readonly Label _lblMessage;

		public LicenseErrorForm()
		{
			Text = "Licence Error";
			FormBorderStyle = FormBorderStyle.FixedDialog;
			MaximizeBox = MinimizeBox = false;
			StartPosition = FormStartPosition.CenterScreen;
			ClientSize = new Size(420, 150);
			_lblMessage = new Label { Location = new Point(12, 12), Size = new Size(396, 90) };
			Button btnImport = new Button { Text = "Import Licence File...", Location = new Point(160, 112), Size = new Size(150, 26), DialogResult = DialogResult.Retry };
			Button btnClose = new Button { Text = "Close", Location = new Point(318, 112), Size = new Size(90, 26), DialogResult = DialogResult.Cancel };
			Controls.AddRange(new Control[] { _lblMessage, btnImport, btnClose });
			CancelButton = btnClose;
		}

		public void InitializeForm(string message)
		{
			_lblMessage.Text = message;
		}
	}
}
