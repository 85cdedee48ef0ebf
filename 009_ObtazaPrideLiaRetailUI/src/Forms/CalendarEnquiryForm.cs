/*
 * Shows a monthly sales calendar for a chosen restaurant. After construction the caller must run
 * InitializeForm, which sets the titles, binds the shop lookup and fills the month list. Picking a
 * month or a shop then reloads the embedded calendar control with that shop and the first day of
 * the chosen month.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Obtaza.PrideLia.Retail.BusinessObjects;
using Obtaza.PrideLia.UI.Forms;

namespace Obtaza.PrideLia.Retail.UI.Forms
{
	public partial class CalendarEnquiryForm : FormBase
	{
		
		#region public methods
		
		public CalendarEnquiryForm()
		{
			InitializeComponent();
		}

		/// <summary>
		/// Must be called once after the constructor; the size set here replaces the designer's
		/// client size.
		/// </summary>
		public void InitializeForm()
		{
			this.Size = new Size(470, 580);
			this.Text = "Sales Calendar Enquiry";
			this.titlePanel1.Title = this.Text;
			this.titlePanel1.SubTitle = "Monthly snap shot on the status of your transactions";
			this.titlePanel1.TitleImage = Resources.Icons.Calendar.ToBitmap();

			this.sysShopLookUp1.DataBind(true);

			this.InitializeMonthComboBox();

			// Changing the shop reuses the month handler, so the calendar reloads for the month
			// already selected.
			this.sysShopLookUp1.EditValueChanged += this.comboBoxEdit1_SelectedIndexChanged;
		}

		private void InitializeMonthComboBox()
		{
			this.comboBoxEdit1.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor;

			//Find the status of the peosted transactions database
			DateTime earliest = RCPostedTransactions.GetEarliest(0);
			if (earliest == DateTime.MinValue)
				earliest = DateTime.Today;

			//find the status of the pending transactions database
			DateTime earliestPend = RCPendingTransactions.GetEarliest(0);
			if (earliestPend == DateTime.MinValue)
				earliestPend = DateTime.Today;
			
			//work out which is the earlites
			DateTime test = earliest;
			if (earliestPend < test)
				test = earliestPend;

			//initialize it to steop at the 1st of the month
			test = new DateTime(test.Year, test.Month, 1);

			// Lists every month from the earliest posted or pending transaction up to the day
			// before the demo today date. Each entry is inserted at index 0, so the newest month
			// comes first. The current month appears only once that date is past its 1st.
			while (test <= Obtaza.PrideLia.DemoHelper.GetDemoTodayDate().AddDays(-1))
			{
				this.comboBoxEdit1.Properties.Items.Insert(0, test.ToString("MMM - yyyy"));
				test = test.AddMonths(1);
			}

			if (this.comboBoxEdit1.Properties.Items.Count == 0)
				throw new Exception("There are no transactions in the database!");

			this.comboBoxEdit1.Properties.DropDownRows = 36;
			// Subscribing before setting index 0 makes the first selection load the calendar at
			// once.
			this.comboBoxEdit1.SelectedIndexChanged += comboBoxEdit1_SelectedIndexChanged;
			this.comboBoxEdit1.SelectedIndex = 0;
		}
		
		#endregion

		#region eveneththandlers

		private void comboBoxEdit1_SelectedIndexChanged(object sender, EventArgs e)
		{
			try
			{
				this.CursorBusy();
				
				// Prefixing "01 - " to the month text makes it parse as the first day of that
				// month.
				this.calendarEnquiryControl1.InititalizeControl(this.sysShopLookUp1.SelectedShop, DateTime.Parse(string.Format("01 - {0}", this.comboBoxEdit1.Text)));
			}
			catch (Exception error)
			{
				this.HandleError(error);
			}
			finally
			{
				this.CursorDefault();
			}
		}

		#endregion
	}
}
