/*
 * Shows a drill-down table in one grid, fed either from a single supplier invoice or from all
 * documents that match the filter bar. A combo box picks the Sage column the grid groups by. Its
 * index maps straight into _groupByFields, so the two lists must stay in the same order. In
 * date-range mode both InitializeControl and the filter's Refresh button reload through
 * RefreshAllDocuments. In invoice mode the filter is hidden and the table is loaded once.
 */
using System;
using System.Data;
using System.Windows.Forms;
using Obtaza.PrideLia.Franchise.BusinessObjects;
using Obtaza.PrideLia.Franchise.DrillDown;
using Obtaza.PrideLia.Franchise.UI.Grids;
using Obtaza.PrideLia.UI.Controls;

namespace Obtaza.PrideLia.Franchise.UI.Controls
{
    /// <summary>
    /// The drill-down (sums by nominal, department and tax code) of one supplier invoice, or of
    /// every pending and posted document in a date range, grouped by the level the user picks.
    /// </summary>
    public class MultiDrillDownControl : UserControlBase
    {
        #region Fields
        private readonly DocumentDrillDownGrid _grid = new DocumentDrillDownGrid();
        private readonly ComboBox _groupByComboBox = new ComboBox();
        private readonly TransactionFilterControl _filterControl = new TransactionFilterControl();
        /// <summary>
        /// Same order as the combo items: index 0 is nominal code, 1 is department, 2 is tax code.
        /// </summary>
        private static readonly string[] _groupByFields = { "SageNominalCode", "SageDepartment", "SageTaxCode" };
        #endregion

        #region Constructors
        public MultiDrillDownControl()
        {
            FlowLayoutPanel groupPanel = new FlowLayoutPanel();
            groupPanel.Dock = DockStyle.Top;
            groupPanel.Height = 30;
            _groupByComboBox.DropDownStyle = ComboBoxStyle.DropDownList;
            _groupByComboBox.Items.AddRange(new object[] { "Nominal Code", "Department", "Tax Code" });
            _groupByComboBox.SelectedIndexChanged += delegate { ApplyGrouping(); };
            groupPanel.Controls.Add(new Label { Text = "Group by", AutoSize = true, Margin = new Padding(3, 6, 3, 0) });
            groupPanel.Controls.Add(_groupByComboBox);
            _grid.Dock = DockStyle.Fill;
            _filterControl.Dock = DockStyle.Top;
            _filterControl.RefreshClick += delegate { RefreshAllDocuments(); };
            // The Fill grid is added first and the Top bars after it, so the filter docks topmost,
            // the group panel sits under it and the grid takes the rest.
            Controls.Add(_grid);
            Controls.Add(groupPanel);
            Controls.Add(_filterControl);
        }
        #endregion

        #region Properties
        public DocumentDrillDownGrid TheGrid
        {
            get { return _grid; }
        }
        #endregion

        #region Public Methods
        /// <summary>Every pending and posted document of the date range in the filter.</summary>
        public void InitializeControl()
        {
            _grid.InitializeGrid();
            _filterControl.InitializeControl();
            // On a first call this changes the index from -1 to 0, which raises
            // SelectedIndexChanged and applies the grouping before the data is loaded.
            _groupByComboBox.SelectedIndex = 0;
            // Called directly, because the filter's InitializeControl raises no RefreshClick.
            RefreshAllDocuments();
        }

        /// <summary>The documents of one supplier invoice; the date filter is hidden.</summary>
        public void InitializeControl(FCSupplierInvoice invoice)
        {
            _grid.InitializeGrid();
            _filterControl.Visible = false;
            _groupByComboBox.SelectedIndex = 0;
            _grid.RefreshGrid(DrillDownManager.GetDrillDown(invoice, DocumentTypeFilterEnmu.AllTransactions));
        }
        #endregion

        #region Private Methods
        private void RefreshAllDocuments()
        {
            DataTable table = DrillDownManager.GetDrillDown(PostedFilterEnum.AllTransactions, _filterControl.DateFrom, _filterControl.DateTo, _filterControl.DocumentNumber);
            _grid.RefreshGrid(table);
        }

        private void ApplyGrouping()
        {
            // Earlier groupings are cleared first, so only the chosen column groups the grid.
            _grid.GroupTemplates.Clear();
            // SelectedIndex is -1 when nothing is chosen, and Math.Max turns that into 0, which
            // groups by nominal code.
            _grid.GroupBy(_groupByFields[Math.Max(0, _groupByComboBox.SelectedIndex)], false);
        }
        #endregion
    }
}
