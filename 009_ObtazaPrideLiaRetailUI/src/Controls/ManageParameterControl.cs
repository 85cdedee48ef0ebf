/*
 * Builds a two-column settings table where each row pairs a caption with an editor bound to one
 * property of the cached Retail parameter record. The constructor creates the empty table, and
 * InititalizeControl adds the rows through AddRow. Each further call of InititalizeControl appends
 * another full set of rows.
 */
using System;
using System.Windows.Forms;
using Obtaza.PrideLia.Retail.BusinessObjects;
using Obtaza.PrideLia.UI.Controls;

namespace Obtaza.PrideLia.Retail.UI.Controls
{
    /// <summary>
    /// Settings page of the Retail parameters: folders, start date and the cash lodgement split.
    /// Each box writes straight into the cached parameter record; SettingForm saves it.
    /// </summary>
    public class ManageParameterControl : UserControlBase
    {
        private readonly TableLayoutPanel _table = new TableLayoutPanel();

        public ManageParameterControl()
        {
            _table.Dock = DockStyle.Fill;
            _table.ColumnCount = 2;
            _table.AutoScroll = true;
            // Captions get a fixed 180 pixels; editors take the remaining width.
            _table.ColumnStyles.Add(new ColumnStyle(SizeType.Absolute, 180));
            _table.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 100));
            Controls.Add(_table);
        }

        public void InititalizeControl(bool readOnly)
        {
            RCParameter parameter = Obtaza.PrideLia.Retail.ComponentManager.ParameterInfo;
            AddRow("Import Folder", "Text", "ImportPath", new TextBox(), parameter, readOnly);
            AddRow("Export Folder", "Text", "ExportPath", new TextBox(), parameter, readOnly);
            AddRow("Archive Folder", "Text", "ArchivePath", new TextBox(), parameter, readOnly);
            AddRow("Log Folder", "Text", "LogPath", new TextBox(), parameter, readOnly);
            DateTimePicker startDate = new DateTimePicker();
            startDate.Format = DateTimePickerFormat.Short;
            // Bound on Value, so StartDate receives a full DateTime; the short format only affects
            // what is displayed.
            AddRow("Import Start Date", "Value", "StartDate", startDate, parameter, readOnly);
            AddRow("Split Cash Lodgement", "Checked", "SplitCashLodgement", new CheckBox(), parameter, readOnly);
            AddRow("Cash Integration Code", "Text", "CashIntegrationCode", new TextBox(), parameter, readOnly);
            AddRow("Cash Currency", "Text", "CashIntegrationCurrency", new TextBox(), parameter, readOnly);
        }

        private void AddRow(string caption, string property, string member, Control editor, object dataSource, bool readOnly)
        {
            Label label = new Label();
            label.Text = caption;
            label.AutoSize = true;
            editor.Dock = DockStyle.Top;
            editor.Enabled = !readOnly;
            // OnPropertyChanged writes each change into the record at once, not only when the
            // editor loses focus.
            editor.DataBindings.Add(property, dataSource, member, false, DataSourceUpdateMode.OnPropertyChanged);
            // With two columns the table fills left to right, so the label lands in the caption
            // column and its editor beside it on the same row.
            _table.Controls.Add(label);
            _table.Controls.Add(editor);
        }
    }
}
