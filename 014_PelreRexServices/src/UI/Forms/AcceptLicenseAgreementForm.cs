/*
 * A modal dialog that loads the licence agreement text from LicenseService, strips its HTML tags
 * and then decodes its entities. Its OK button stays disabled until the acceptance box is ticked,
 * and the caller reads the dialog result.
 */
using System.Drawing;
using System.Net;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using PelreRex.Services;

namespace PelreRex.UI.Forms
{
	/// <summary>Shows the licence agreement; closes with OK when the user accepts it.</summary>
	public class AcceptLicenseAgreementForm : Form
	{
		public AcceptLicenseAgreementForm()
		{
			Text = "Licence Agreement";
			StartPosition = FormStartPosition.CenterScreen;
			ClientSize = new Size(560, 420);
			// The server's copy is HTML; it is shown as plain text.
			string text = WebUtility.HtmlDecode(Regex.Replace(LicenseService.GetLicenseAgreementHTML(), "<[^>]+>", string.Empty));
			// Normalising every line ending to \r\n matters because a multiline TextBox breaks
			// lines only at \r\n; without it, lone \n from the server would run lines together.
			TextBox txtAgreement = new TextBox { Multiline = true, ReadOnly = true, ScrollBars = ScrollBars.Vertical, Location = new Point(12, 12), Size = new Size(536, 330), Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right, Text = text.Replace("\r\n", "\n").Replace("\n", "\r\n") };
			CheckBox chkAccept = new CheckBox { Text = "I accept the terms of the licence agreement", Location = new Point(12, 352), AutoSize = true, Anchor = AnchorStyles.Bottom | AnchorStyles.Left };
			// Because of its DialogResult, pressing OK closes a modal form with OK. It starts
			// disabled, and the handler below enables it only while the box is ticked.
			Button btnOK = new Button { Text = "OK", Location = new Point(372, 384), Enabled = false, DialogResult = DialogResult.OK, Anchor = AnchorStyles.Bottom | AnchorStyles.Right };
			Button btnCancel = new Button { Text = "Cancel", Location = new Point(460, 384), DialogResult = DialogResult.Cancel, Anchor = AnchorStyles.Bottom | AnchorStyles.Right };
			chkAccept.CheckedChanged += (s, e) => btnOK.Enabled = chkAccept.Checked;
			Controls.AddRange(new Control[] { txtAgreement, chkAccept, btnOK, btnCancel });
			// Esc closes the dialog with Cancel.
			CancelButton = btnCancel;
		}
	}
}
