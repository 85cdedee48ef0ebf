/*
 * Edits the Franchise parameter record held by ComponentManager.ParameterInfo through a two-column
 * table of captions and editors. The constructor only lays out the rows. InititalizeControl binds
 * the supplier list, copies the record's values into the editors and sets the read-only state. It
 * then subscribes change handlers that write each edit straight back into that same record.
 * Nothing in this control saves the record.
 */
using System;
using System.Windows.Forms;
using DevExpress.XtraEditors;
using Obtaza.PrideLia.Franchise.BusinessObjects;
using Obtaza.PrideLia.UI.Controls;
using Obtaza.PrideLia.UI.LookUps;

namespace Obtaza.PrideLia.Franchise.UI.Controls
{
    /// <summary>
    /// The Franchise parameters: the import, export, archive and log folders, the central billing
    /// supplier (a Sage supplier account) and the narrative prefix. Edits go straight into
    /// ComponentManager.ParameterInfo, which the settings form saves.
    /// </summary>
    public class ManageParameterControl : UserControlBase
    {
        #region Fields
        private readonly TableLayoutPanel _table = new TableLayoutPanel();
        private readonly BrowseButtonEdit _importPath = new BrowseButtonEdit();
        private readonly BrowseButtonEdit _exportPath = new BrowseButtonEdit();
        private readonly BrowseButtonEdit _archivePath = new BrowseButtonEdit();
        private readonly BrowseButtonEdit _logPath = new BrowseButtonEdit();
        private readonly SageSupplierLookUp _supplierLookUp = new SageSupplierLookUp();
        private readonly TextBox _narrativePrefix = new TextBox();
        #endregion

        #region Constructors
        public ManageParameterControl()
        {
            _table.Dock = DockStyle.Fill;
            _table.ColumnCount = 2;
            // The first column is a fixed 200 pixels for the captions, and the second takes all
            // the remaining width for the editors.
            _table.ColumnStyles.Add(new ColumnStyle(SizeType.Absolute, 200));
            _table.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 100));
            AddRow("Import Folder", _importPath);
            AddRow("Export Folder", _exportPath);
            AddRow("Archive Folder", _archivePath);
            AddRow("Log Folder", _logPath);
            AddRow("Central Billing Supplier", _supplierLookUp);
            AddRow("Narrative Prefix", _narrativePrefix);
            Controls.Add(_table);
        }
        #endregion

        #region Public Methods
        /// <summary>Shows the current parameters; readOnly locks every editor.</summary>
        public void InititalizeControl(bool readOnly)
        {
            FCParameter parameter = Obtaza.PrideLia.Franchise.ComponentManager.ParameterInfo;
            _supplierLookUp.DataBind();
            _importPath.EditValue = parameter.ImportPath;
            _exportPath.EditValue = parameter.ExportPath;
            _archivePath.EditValue = parameter.ArchivePath;
            _logPath.EditValue = parameter.LogPath;
            _supplierLookUp.EditValue = parameter.CentralBillingSupplierCode;
            _narrativePrefix.Text = parameter.NarrativePrefix;
            // MaxLength only limits typing in the box, so a longer prefix already in the record is
            // shown unchanged, and it stays unchanged until the user edits it.
            _narrativePrefix.MaxLength = 20;

            // The four folder editors browse for folders and share the read-only flag. The
            // supplier lookup is disabled instead, and the prefix box gets its own ReadOnly.
            foreach (BrowseButtonEdit edit in new BrowseButtonEdit[] { _importPath, _exportPath, _archivePath, _logPath })
            {
                edit.BrowseType = BrowseButtonEditTypeEnum.BrowseFolders;
                edit.ReadOnly = readOnly;
            }
            _supplierLookUp.Enabled = !readOnly;
            _narrativePrefix.ReadOnly = readOnly;

            // Handlers are attached after the editors are filled, so loading the values does not
            // write them back into the record. Convert.ToString turns a null EditValue into an
            // empty string before it is stored.
            _importPath.EditValueChanged += delegate { parameter.ImportPath = Convert.ToString(_importPath.EditValue); };
            _exportPath.EditValueChanged += delegate { parameter.ExportPath = Convert.ToString(_exportPath.EditValue); };
            _archivePath.EditValueChanged += delegate { parameter.ArchivePath = Convert.ToString(_archivePath.EditValue); };
            _logPath.EditValueChanged += delegate { parameter.LogPath = Convert.ToString(_logPath.EditValue); };
            _supplierLookUp.EditValueChanged += delegate { parameter.CentralBillingSupplierCode = Convert.ToString(_supplierLookUp.EditValue); };
            _narrativePrefix.TextChanged += delegate { parameter.NarrativePrefix = _narrativePrefix.Text; };
        }
        #endregion

        #region Private Methods
        private void AddRow(string caption, Control editor)
        {
            // Each editor fills its cell in the percent column. Captions and editors are added in
            // alternation, so each AddRow call fills exactly one row of the two-column table.
            editor.Dock = DockStyle.Fill;
            // The 6-pixel top margin moves each caption down within its cell, next to the editor
            // beside it.
            _table.Controls.Add(new Label { Text = caption, AutoSize = true, Margin = new Padding(3, 6, 3, 0) });
            _table.Controls.Add(editor);
        }
        #endregion
    }
}
