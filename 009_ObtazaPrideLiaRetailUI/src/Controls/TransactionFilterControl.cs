/*
 * Builds a one-line filter bar of a restaurant look-up, two date pickers, a type look-up and a
 * Refresh button, and exposes their current values as read-only properties. InitializeControl must
 * run first so the look-ups have their data and the pickers their default range. The Refresh
 * button and every SetFilters overload end in OnRefreshClick, so subscribers to RefreshClick
 * re-query in one place and then read the properties. The overloads with arguments first push
 * their values into the controls.
 */
using System;
using System.Windows.Forms;
using DevExpress.XtraEditors;
using Obtaza.PrideLia.Retail.BusinessObjects;
using Obtaza.PrideLia.Retail.UI.LookUps;
using Obtaza.PrideLia.UI.Controls;
using Obtaza.PrideLia.UI.LookUps;

namespace Obtaza.PrideLia.Retail.UI.Controls
{
    /// <summary>
    /// Signature of RefreshClick; subscribers get the filter bar as sender and empty event data.
    /// </summary>
    public delegate void RefreshClickEventHandler(object sender, EventArgs e);

    /// <summary>
    /// The filter bar of the transaction windows: restaurant (or all), date range, transaction type
    /// (or any) and Refresh. SetFilters sets the values and raises RefreshClick.
    /// </summary>
    public class TransactionFilterControl : UserControlBase
    {
        #region Fields
        private readonly SysShopLookUp _shopLookUp = new SysShopLookUp();
        private readonly DateTimePicker _dateFrom = new DateTimePicker();
        private readonly DateTimePicker _dateTo = new DateTimePicker();
        private readonly Label _typeLabel = new Label();
        private readonly TransactionTypeLookUp _typeLookUp = new TransactionTypeLookUp();
        private readonly SimpleButton _refreshButton = new SimpleButton();
        /// <summary>
        /// Backs TransactionTypeFilterVisible; starts true to match the type controls, which are
        /// visible when created.
        /// </summary>
        private bool _transactionTypeFilterVisible = true;
        #endregion

        public event RefreshClickEventHandler RefreshClick;

        #region Constructors
        public TransactionFilterControl()
        {
            FlowLayoutPanel panel = new FlowLayoutPanel();
            panel.Dock = DockStyle.Fill;
            // No wrapping keeps every control on the single row; the height of 39 set below leaves
            // room for one line only.
            panel.WrapContents = false;
            _shopLookUp.Width = 200;
            _dateFrom.Format = _dateTo.Format = DateTimePickerFormat.Short;
            _dateFrom.Width = _dateTo.Width = 100;
            _typeLabel.Text = "Type";
            _typeLabel.AutoSize = true;
            _typeLookUp.Width = 120;
            _refreshButton.Text = "Refresh";
            _refreshButton.Click += delegate { OnRefreshClick(); };
            panel.Controls.AddRange(new Control[] { NewLabel("Restaurant"), _shopLookUp, NewLabel("From"), _dateFrom, NewLabel("To"), _dateTo, _typeLabel, _typeLookUp, _refreshButton });
            Controls.Add(panel);
            Height = 39;
        }
        #endregion

        #region Properties
        public int SelectedShopID
        {
            get { return _shopLookUp.SelectedShopID; }
        }

        public DateTime DateFrom
        {
            // Date drops any time of day the picker holds, e.g. 5 March 14:30 becomes 5 March
            // 00:00, so ranges compare on whole days.
            get { return _dateFrom.Value.Date; }
        }

        public DateTime DateTo
        {
            get { return _dateTo.Value.Date; }
        }

        /// <summary>
        /// Any (no filter) when no type is chosen.
        /// </summary>
        public TransactionTypeEnum TransactionType
        {
            get { return _typeLookUp.SelectedTransactionType == null ? TransactionTypeEnum.Any : _typeLookUp.SelectedTransactionType.TransactionType; }
        }

        public bool TransactionTypeFilterVisible
        {
            get { return _transactionTypeFilterVisible; }
            set
            {
                _transactionTypeFilterVisible = value;
                _typeLabel.Visible = value;
                _typeLookUp.Visible = value;
            }
        }
        #endregion

        #region Public Methods
        /// <summary>
        /// Binds the look-ups and sets the default range; raises nothing.
        /// </summary>
        public void InitializeControl()
        {
            _shopLookUp.DataBind(true);
            _typeLookUp.DataBind();
            _dateFrom.Value = Obtaza.PrideLia.ComponentManager.DefaultDateFrom;
            _dateTo.Value = Obtaza.PrideLia.ComponentManager.DefaultDateTo;
        }

        public void SetFilters()
        {
            OnRefreshClick();
        }

        public void SetFilters(int shopID, DateTime dateFrom, DateTime dateTo)
        {
            // Passes the currently selected type, so only the restaurant and dates change.
            SetFilters(shopID, dateFrom, dateTo, TransactionType);
        }

        public void SetFilters(int shopID, DateTime dateFrom, DateTime dateTo, TransactionTypeEnum transactionType)
        {
            _shopLookUp.SelectedShopID = shopID;
            _dateFrom.Value = dateFrom;
            _dateTo.Value = dateTo;
            // Cleared first so that, when no configured type matches, the look-up is left empty
            // and TransactionType reads back as Any. The loop does not stop at a match, so with
            // duplicates the last one wins.
            _typeLookUp.SelectedTransactionType = null;
            foreach (RCTransactionType type in Obtaza.PrideLia.Retail.ComponentManager.RCTransactionTypes)
            {
                if (type.TransactionType == transactionType)
                    _typeLookUp.SelectedTransactionType = type;
            }
            OnRefreshClick();
        }

        /// <summary>
        /// Gives the restaurant look-up a quarter of the bar, at least 150 pixels.
        /// </summary>
        public void ResizeShopLookup()
        {
            // For example, a bar 800 pixels wide gives 200, and one 400 pixels wide gives 100,
            // which is raised to 150.
            _shopLookUp.Width = Math.Max(150, Width / 4);
        }
        #endregion

        #region Private Methods
        private static Label NewLabel(string text)
        {
            Label label = new Label();
            label.Text = text;
            label.AutoSize = true;
            return label;
        }

        private void OnRefreshClick()
        {
            // With no subscriber, nothing is raised.
            if (RefreshClick != null)
                RefreshClick(this, EventArgs.Empty);
        }
        #endregion
    }
}
