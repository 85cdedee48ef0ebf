/*
 * Shows a read-only summary of the licence that LicenseService returns for a product, with buttons
 * that open the agreement, terms and privacy pages through LicenseService. InitializeForm must be
 * called with the product code and version before the form is shown.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using PelreRex.Services;

namespace PelreRex.UI.Forms
{
	/// <summary>Shows the licence of a product and links to its agreement, terms and privacy pages.</summary>
	public class ViewLicenseInfoForm : Form
	{
		private readonly TextBox _txtInfo = new TextBox { Multiline = true, ReadOnly = true, Location = new Point(12, 12), Size = new Size(456, 180) };

		public ViewLicenseInfoForm()
		{
			Text = "Licence Information";
			FormBorderStyle = FormBorderStyle.FixedDialog;
			MaximizeBox = MinimizeBox = false;
			StartPosition = FormStartPosition.CenterScreen;
			ClientSize = new Size(480, 240);
			Controls.Add(_txtInfo);
			AddButton("Licence Agreement", 12, (s, e) => LicenseService.BrowseToLicenseAgreement());
			AddButton("Terms and Conditions", 136, (s, e) => LicenseService.BrowseToTermsAndConditons());
			AddButton("Privacy Policy", 260, (s, e) => LicenseService.BrowseToPrivacyPolicy());
			// AddButton returns the button it creates, so Close also becomes the Esc button.
			CancelButton = AddButton("Close", 384, (s, e) => Close());
		}

		public void InitializeForm(string productCode, string productVersion)
		{
			LicenseInfo licFile = LicenseService.GetLicenseInfo(productCode);
			// The version shown comes from the caller, not from the licence. In Status, Locked
			// takes precedence over Active, and " (trial)" is appended in either case.
			_txtInfo.Text = string.Join(Environment.NewLine,
				$"Customer: {licFile.customerCode}",
				$"Product: {licFile.productCode} {productVersion}",
				$"Licensed: {licFile.productInfo}",
				$"Status: {(licFile.isLocked ? "Locked" : licFile.isActive ? "Active" : "Not activated")}{(licFile.IsTrialLicense ? " (trial)" : string.Empty)}",
				$"Expires: {licFile.expiryDate:d}",
				$"Last checked: {licFile.lastCheckDate:d}");
		}

		private Button AddButton(string text, int left, EventHandler click)
		{
			// All buttons share one row; their left edges 12, 136, 260 and 384 step by 124, which
			// is the width of 118 plus a gap of 6.
			Button button = new Button { Text = text, Location = new Point(left, 204), Size = new Size(118, 26) };
			button.Click += click;
			Controls.Add(button);
			return button;
		}
	}
}
