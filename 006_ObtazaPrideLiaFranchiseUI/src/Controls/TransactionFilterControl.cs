/*
 * Holds the date range and document number used to filter document lists. It raises RefreshClick
 * when Refresh is pressed, when PerformRefreshClick is called, or when SetFilters is called with
 * refresh true. Owners read DateFrom, DateTo and DocumentNumber in their RefreshClick handler.
 * Setting the dates through InitializeControl, or through SetFilters without refresh, does not
 * trigger a reload.
 */
using System;
using System.Windows.Forms;
using DevExpress.XtraEditors;
using Obtaza.PrideLia.UI.Controls;

namespace Obtaza.PrideLia.Franchise.UI.Controls
{
    public delegate void RefreshClickEventHandler(object sender, EventArgs e);

    /// <summary>
    /// The filter bar of the Franchise windows: document date range, document number and Refresh.
    /// </summary>
    public class TransactionFilterControl : UserControlBase
    {
        #region Fields
        private readonly DateTimePicker _dateFrom = new DateTimePicker();
        private readonly DateTimePicker _dateTo = new DateTimePicker();
        private readonly TextBox _documentNumber = new TextBox();
        private readonly SimpleButton _refreshButton = new SimpleButton();
        #endregion

        public event RefreshClickEventHandler RefreshClick;

        #region Constructors
        public TransactionFilterControl()
        {
            FlowLayoutPanel panel = new FlowLayoutPanel();
            panel.Dock = DockStyle.Fill;
            // With wrapping off, every field stays on one row at the fixed height set below.
            panel.WrapContents = false;
            _dateFrom.Format = _dateTo.Format = DateTimePickerFormat.Short;
            _dateFrom.Width = _dateTo.Width = 100;
            _documentNumber.Width = 120;
            _refreshButton.Text = "Refresh";
            _refreshButton.Click += delegate { PerformRefreshClick(); };
            panel.Controls.AddRange(new Control[] { NewLabel("From"), _dateFrom, NewLabel("To"), _dateTo, NewLabel("Doc. No."), _documentNumber, _refreshButton });
            Controls.Add(panel);
            // The panel is docked Fill inside the control, so it takes this height.
            Height = 39;
        }
        #endregion

        #region Properties
        public DateTime DateFrom
        {
            // Only the date part is returned, so a picker value of 14:30 on a given day comes back
            // as 00:00 of that day.
            get { return _dateFrom.Value.Date; }
        }

        public DateTime DateTo
        {
            get { return _dateTo.Value.Date; }
        }

        /// <summary>Empty when no document number is given (no filter).</summary>
        public string DocumentNumber
        {
            // The text is trimmed, so "  1234 " filters on "1234" and a box holding only spaces
            // means no filter.
            get { return _documentNumber.Text.Trim(); }
        }
        #endregion

        #region Public Methods
        /// <summary>Sets the default range; raises nothing.</summary>
        public void InitializeControl()
        {
            _dateFrom.Value = Obtaza.PrideLia.ComponentManager.DefaultDateFrom;
            _dateTo.Value = Obtaza.PrideLia.ComponentManager.DefaultDateTo;
        }

        /// <summary>Sets the range; RefreshClick is raised only when refresh is true.</summary>
        public void SetFilters(DateTime dateFrom, DateTime dateTo, bool refresh = false)
        {
            _dateFrom.Value = dateFrom;
            _dateTo.Value = dateTo;
            // The event goes through PerformRefreshClick, so nothing happens when there is no
            // subscriber.
            if (refresh) PerformRefreshClick();
        }

        public void PerformRefreshClick()
        {
            if (RefreshClick != null) RefreshClick(this, EventArgs.Empty);
        }
        #endregion

        #region Private Methods
        private static Label NewLabel(string text)
        {
            Label label = new Label();
            label.Text = text;
            label.AutoSize = true;
            // A top margin of 6 pushes the label text down toward the middle of the row of pickers
            // and text box.
            label.Margin = new Padding(3, 6, 3, 0);
            return label;
        }
        #endregion
    }
}
