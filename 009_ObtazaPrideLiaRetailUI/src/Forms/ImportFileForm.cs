using System;
using System.Drawing;
using System.Windows.Forms;
using DevExpress.XtraEditors;
using Obtaza.PrideLia.Retail.DTS;
using Obtaza.PrideLia.UI.Controls;
using Obtaza.PrideLia.UI.Forms;
using Obtaza.PrideLia.UI.LookUps;
using Obtaza.Windows.Forms;

namespace Obtaza.PrideLia.Retail.UI.Forms
{
    /// <summary>
    /// Imports a restaurant's sales file (dBase or CSV) picked by hand, for a date range; skipped
    /// days and errors are listed afterwards.
    /// </summary>
    public class ImportFileForm : ContentFormBase
    {
        #region Fields
        private readonly TableLayoutPanel _table = new TableLayoutPanel();
        private readonly SysShopLookUp _shopLookUp = new SysShopLookUp();
        private readonly TextBox _filePath = new TextBox();
        private readonly SimpleButton _browseButton = new SimpleButton();
        private readonly DateTimePicker _dateFrom = new DateTimePicker();
        private readonly DateTimePicker _dateTo = new DateTimePicker();
        #endregion

        public ImportFileForm()
        {
            _table.Dock = DockStyle.Fill;
            _table.ColumnCount = 3;
            _filePath.Width = 260;
            _browseButton.Text = "...";
            _browseButton.Width = 30;
            _browseButton.Click += new EventHandler(browseButton_Click);
            AddRow("Restaurant", _shopLookUp, null);
            AddRow("Sales File", _filePath, _browseButton);
            AddRow("Date From", _dateFrom, null);
            AddRow("Date To", _dateTo, null);
            mainContainerPanel.Controls.Add(_table);
            dialogButtonPanel.ButtonClick += new ButtonClickEventHandler(dialogButtonPanel_ButtonClick);
        }

        public void InitializeForm()
        {
            InitializeForm("Import Sales File", new Size(480, 280));
            _shopLookUp.DataBind();
            _dateFrom.Format = _dateTo.Format = DateTimePickerFormat.Short;
            _dateFrom.Value = Obtaza.PrideLia.ComponentManager.DefaultDateFrom;
            _dateTo.Value = DateTime.Today.AddDays(-1);
            dialogButtonPanel.ButtonLayout = DialogButtonPanelLayoutEnum.OkCancel;
        }

        #region Private Methods
        private void browseButton_Click(object sender, EventArgs e)
        {
            OpenFileDialog dialog = new OpenFileDialog();
            dialog.Filter = "Sales files (*.dbf;*.csv)|*.dbf;*.csv|All files (*.*)|*.*";
            if (dialog.ShowDialog() == DialogResult.OK)
                _filePath.Text = dialog.FileName;
        }

        /// <summary>
        /// Ok runs the import; the window stays open for another file.
        /// </summary>
        private void dialogButtonPanel_ButtonClick(object sender, DialogButtonPanelClickEventArgs e)
        {
            if (e.Button != DialogButtonEnum.Ok)
                return;

            try
            {
                CursorBusy();
                SalesImportFileManager manager = AutoImport.CreateImportManager(_filePath.Text, _shopLookUp.SelectedShop, _dateFrom.Value.Date, _dateTo.Value.Date);
                manager.ReadFile();

                if (manager.Errors.Count > 0 || manager.Warnings.Count > 0)
                {
                    ProcessErrorWarningForm form = new ProcessErrorWarningForm();
                    form.InitializeForm(string.Format("Sales Import Report ({0} days imported)", manager.ImportedDaysCount), manager.Errors, manager.Warnings);
                    form.ShowDialog();
                }
                else
                {
                    MyMessageBox.Show(string.Format("{0} days imported", manager.ImportedDaysCount));
                }
            }
            finally
            {
                CursorDefault();
            }
        }

        private void AddRow(string caption, Control control, Control extra)
        {
            Label label = new Label();
            label.Text = caption;
            label.AutoSize = true;
            _table.Controls.Add(label);
            _table.Controls.Add(control);
            _table.Controls.Add(extra ?? new Label());
        }
        #endregion
    }
}
