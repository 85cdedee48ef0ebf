/*
 * Builds a two-column form of label and input rows. One button downloads the licence for a
 * customer code and saves it; the other sends a trial request with the contact details.
 * InitializeForm supplies the product code and version that both requests use. A successful action
 * closes the form with OK; any error is shown in a message box and the form stays open.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using PelreRex.Services;

namespace PelreRex.UI.Forms
{
	/// <summary>
	/// Asks for the customer code and downloads that customer's licence, or requests a trial licence.
	/// Closes with OK once a licence file is saved.
	/// </summary>
	public class EnterLicenseForm : Form
	{
		/// <summary>
		/// Two columns let each AddRow call fill exactly one row, with the label in the first
		/// column and the control in the second.
		/// </summary>
		private readonly TableLayoutPanel _layout = new TableLayoutPanel { Dock = DockStyle.Fill, ColumnCount = 2, Padding = new Padding(8) };
		private readonly TextBox _txtCustomerCode = new TextBox();
		private readonly TextBox _txtContactName = new TextBox();
		private readonly TextBox _txtContactEMail = new TextBox();
		private readonly TextBox _txtCompanyName = new TextBox();
		private readonly TextBox _txtTelephone = new TextBox();
		private string _productCode;
		private string _productVersion;

		public EnterLicenseForm()
		{
			Text = "Enter Licence";
			FormBorderStyle = FormBorderStyle.FixedDialog;
			MaximizeBox = MinimizeBox = false;
			StartPosition = FormStartPosition.CenterScreen;
			ClientSize = new Size(400, 270);
			// The order of the calls is the order of the rows on screen.
			AddRow("Customer code:", _txtCustomerCode);
			AddRow(string.Empty, AddButton("Activate", ActivateClick));
			AddRow("Or request a trial:", new Label());
			AddRow("Contact name:", _txtContactName);
			AddRow("E-mail:", _txtContactEMail);
			AddRow("Company:", _txtCompanyName);
			AddRow("Telephone:", _txtTelephone);
			AddRow(string.Empty, AddButton("Request Trial", RequestTrialClick));
			Controls.Add(_layout);
		}

		/// <summary>
		/// This must run before either button is used; until then both codes are null.
		/// </summary>
		public void InitializeForm(string productCode, string productVersion)
		{
			_productCode = productCode;
			_productVersion = productVersion;
			Text = $"Enter Licence - {productCode} {productVersion}";
		}

		private void AddRow(string label, Control control)
		{
			control.Width = 240;
			_layout.Controls.Add(new Label { Text = label, AutoSize = true, Anchor = AnchorStyles.Left });
			_layout.Controls.Add(control);
		}

		private static Button AddButton(string text, EventHandler click)
		{
			Button button = new Button { Text = text };
			button.Click += click;
			return button;
		}

		private void ActivateClick(object sender, EventArgs e)
		{
			try
			{
				LicenseInfo licFile = new LicenseInfo();
				// Only the customer code is trimmed; the trial fields are sent exactly as typed.
				licFile.LoadFromXML(LicenseService.DownloadLicense(_txtCustomerCode.Text.Trim(), _productCode, _productVersion));
				// The file is named after the productCode in the downloaded licence, not after
				// _productCode.
				licFile.SaveFile();
				// Setting DialogResult closes the modal form.
				DialogResult = DialogResult.OK;
			}
			catch (Exception ex)
			{
				MyMessageBox.ErrorBox(ex.Message);
			}
		}

		private void RequestTrialClick(object sender, EventArgs e)
		{
			try
			{
				// The form closes with OK as soon as this call returns; nothing is saved here.
				LicenseService.RequestTrialLicense(_productCode, _productVersion, _txtContactName.Text, _txtContactEMail.Text, _txtCompanyName.Text, _txtTelephone.Text);
				DialogResult = DialogResult.OK;
			}
			catch (Exception ex)
			{
				MyMessageBox.ErrorBox(ex.Message);
			}
		}
	}
}
