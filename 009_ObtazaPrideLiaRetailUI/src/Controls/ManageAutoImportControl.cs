using System;
using System.Windows.Forms;
using Obtaza.PrideLia.BusinessObjects;
using Obtaza.PrideLia.Retail.BusinessObjects;
using Obtaza.PrideLia.UI.Controls;

namespace Obtaza.PrideLia.Retail.UI.Controls
{
    /// <summary>
    /// Settings page of the automated import: the shop network (address mask, domain, user) and
    /// the restaurants with their files. SettingForm saves the parameter record and the shops.
    /// </summary>
    public class ManageAutoImportControl : UserControlBase
    {
        #region Fields
        private readonly TableLayoutPanel _table = new TableLayoutPanel();
        private readonly DataGridView _shopGrid = new DataGridView();
        private readonly Button _addShopButton = new Button();
        #endregion

        public ManageAutoImportControl()
        {
            _table.Dock = DockStyle.Top;
            _table.AutoSize = true;
            _table.ColumnCount = 2;
            _table.ColumnStyles.Add(new ColumnStyle(SizeType.Absolute, 180));
            _table.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 100));
            _shopGrid.Dock = DockStyle.Fill;
            _shopGrid.AutoGenerateColumns = false;
            _addShopButton.Text = "Add Restaurant";
            _addShopButton.AutoSize = true;
            _addShopButton.Dock = DockStyle.Top;
            _addShopButton.Click += new EventHandler(addShopButton_Click);
            Controls.Add(_shopGrid);
            Controls.Add(_addShopButton);
            Controls.Add(_table);
        }

        public void InititalizeControl(bool readOnly)
        {
            RCParameter parameter = Obtaza.PrideLia.Retail.ComponentManager.ParameterInfo;
            AddRow("Automated Import Enabled", "Checked", "McDVPNEnabled", new CheckBox(), parameter, readOnly);
            AddRow("Shop Address (XX = shop no.)", "Text", "McDVPNIPAddress", new TextBox(), parameter, readOnly);
            AddRow("User Domain", "Text", "McDVPNUserDomain", new TextBox(), parameter, readOnly);
            AddRow("User Name (XX = shop code)", "Text", "McDVPNUserName", new TextBox(), parameter, readOnly);

            AddColumn("ShopCode", "Code");
            AddColumn("ShopName", "Restaurant");
            AddColumn("SageDepartment", "Department");
            AddColumn("McDVPNIPAddress", "Address");
            AddColumn("McDVPNDataFolder", "Data Folder");
            AddColumn("McDVPNSalesFileName", "Sales File");
            AddColumn("McDVPNCashFileName", "Cash File");
            AddColumn(SysShop.FIELD_ErrorMessage, "Error Message").Visible = false;
            _shopGrid.ReadOnly = readOnly;
            // Mono's grid loses a row typed into its new-row line, so shops are added by the button.
            _shopGrid.AllowUserToAddRows = false;
            _addShopButton.Enabled = !readOnly;
            _shopGrid.DataSource = Obtaza.PrideLia.ComponentManager.Shops;
        }

        /// <summary>
        /// Shows the per-shop messages of a failed save.
        /// </summary>
        public void ShowErrorColumn()
        {
            _shopGrid.Columns[SysShop.FIELD_ErrorMessage].Visible = true;
            _shopGrid.Columns[SysShop.FIELD_ErrorMessage].AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells;
        }

        #region Private Methods
        /// <summary>
        /// Adds a shop with the link defaults and puts the cursor on its code.
        /// </summary>
        private void addShopButton_Click(object sender, EventArgs e)
        {
            SysShops shops = Obtaza.PrideLia.ComponentManager.Shops;
            shops.AddNew();
            shops.EndNew(shops.Count - 1);
            _shopGrid.CurrentCell = _shopGrid.Rows[_shopGrid.Rows.Count - 1].Cells["ShopCode"];
            _shopGrid.BeginEdit(true);
        }

        private DataGridViewColumn AddColumn(string member, string caption)
        {
            DataGridViewTextBoxColumn column = new DataGridViewTextBoxColumn();
            column.Name = column.DataPropertyName = member;
            column.HeaderText = caption;
            _shopGrid.Columns.Add(column);
            return column;
        }

        private void AddRow(string caption, string property, string member, Control editor, object dataSource, bool readOnly)
        {
            Label label = new Label();
            label.Text = caption;
            label.AutoSize = true;
            editor.Dock = DockStyle.Top;
            editor.Enabled = !readOnly;
            _table.Controls.Add(label);
            _table.Controls.Add(editor);
            // Bound once placed: Mono binds a box only when it gets its binding context, and
            // this page is filled after the form's context exists (the Mappings grid makes it).
            editor.DataBindings.Add(property, dataSource, member, false, DataSourceUpdateMode.OnPropertyChanged);
        }
        #endregion
    }
}
