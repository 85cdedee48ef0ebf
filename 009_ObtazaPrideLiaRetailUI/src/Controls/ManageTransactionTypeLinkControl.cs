/*
 * Lets a user edit the grid of RCTransactionTypeLink entries held in
 * ComponentManager.RCTransactionTypeLinks, along with three settings bound two-way to
 * ComponentManager.ParameterInfo: customer account number, till difference nominal and narrative
 * prefix. InitializeControl must run after construction, because it adds the data bindings,
 * applies read-only state, wires the change handlers and fills the name labels. Deleting a row
 * moves the link from the shared collection into DeletedTransactionTypeLinks. Resetting reloads
 * the grid defaults and sets MappingHasBeenReset, so the caller can read both afterwards.
 * Wizard_Validate commits grid edits, checks every link and both account codes, and throws one
 * summary exception if anything failed.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Windows.Forms;

using Obtaza.PrideLia.UI.Controls;
using Obtaza.PrideLia.Retail.BusinessObjects;
using Obtaza.PrideLia.Retail.PersistentObjects;
using Obtaza.Windows.Forms;
using Obtaza.PrideLia.UI;
using Obtaza.PrideLia.Retail;
using Obtaza.PrideLia.Retail.UI.Grids;
using Obtaza.PrideLia.SageLink;
using Obtaza.SageLine50;
using SageDataObject280;
using Obtaza.PrideLia.UI.LookUps;

namespace Obtaza.PrideLia.Retail.UI.Controls
{
    using ComponentManager = Obtaza.PrideLia.Retail.ComponentManager;

    public class ManageTransactionTypeLinkControl : UserControlBase
    {
        /// <summary>
        /// Set only after a confirmed reset succeeds; InitializeControl clears it again.
        /// </summary>
        private bool _mappingHasBeenReset = false;
        /// <summary>
        /// Collects every link removed through the delete link; nothing in this control ever
        /// empties it.
        /// </summary>
        private RCTransactionTypeLinks _deletedTransactionTypeLinks;

        private IContainer components;
        private TransactionTypeLinkGrid transactionTypeLinkGrid1;
        private Xceed.Grid.DataRow dataRowTemplate1;
        private Xceed.Grid.GroupByRow groupByRow1;
        private Xceed.Grid.ColumnManagerRow columnManagerRow1;
        private DevExpress.XtraEditors.GroupControl groupControl1;
        private DevExpress.XtraEditors.GroupControl groupControl2;
        private DevExpress.XtraEditors.LabelControl labelControl1;
        private DevExpress.XtraEditors.LabelControl labelControl2;
        private DevExpress.XtraEditors.LabelControl nominalNameLabel;
        private DevExpress.XtraEditors.LabelControl customerNameLabel;
        private LinkLabel resetDefaultLinkLabel;
        private DevExpress.XtraEditors.TextEdit narrativePrefixTextEdit;
        private DevExpress.XtraEditors.LabelControl labelControl3;
        private LinkLabel deleteItemLinkLabel;
        private TitlePanel warningPanel;
        private SageNominalLookUp sageNominalLookUp1;
        private SageCustomersLookUp sageCustomersLookUp1;

        public bool MappingHasBeenReset
        {
            get { return _mappingHasBeenReset; }
        }

        /// <summary>
        /// Created on first access, so callers never receive null even when nothing was deleted.
        /// </summary>
        public RCTransactionTypeLinks DeletedTransactionTypeLinks
        {
            get
            {
                if (_deletedTransactionTypeLinks == null)
                    _deletedTransactionTypeLinks = new RCTransactionTypeLinks();
                return _deletedTransactionTypeLinks;
            }
        }

        public ManageTransactionTypeLinkControl()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Pass true to show the data without allowing changes; in that mode the delete link and
        /// all three editors are disabled.
        /// </summary>
        public void InitializeControl(bool readOnly)
        {
            deleteItemLinkLabel.Enabled = !readOnly;

            _mappingHasBeenReset = false;
            transactionTypeLinkGrid1.InitializeGrid(readOnly);

            sageCustomersLookUp1.DataBind();
            // OnPropertyChanged writes each edit into ParameterInfo as soon as EditValue changes,
            // rather than waiting for the editor to lose focus.
            sageCustomersLookUp1.DataBindings.Add("EditValue", ComponentManager.ParameterInfo, "CustomerAccountNumber", false, DataSourceUpdateMode.OnPropertyChanged);
            sageNominalLookUp1.DataBind();
            sageNominalLookUp1.DataBindings.Add("EditValue", ComponentManager.ParameterInfo, "TillDifferenceNominal", false, DataSourceUpdateMode.OnPropertyChanged);
            narrativePrefixTextEdit.DataBindings.Add("EditValue", ComponentManager.ParameterInfo, "NarrativePrefix", false, DataSourceUpdateMode.OnPropertyChanged);
            // Together with the upper-case CharacterCasing set in the designer, the prefix is
            // limited to ten upper-case characters.
            narrativePrefixTextEdit.Properties.MaxLength = 10;

            sageCustomersLookUp1.Properties.ReadOnly = readOnly;
            narrativePrefixTextEdit.Properties.ReadOnly = readOnly;
            sageNominalLookUp1.Properties.ReadOnly = readOnly;

            // The handlers are wired only when editing is allowed, so in read-only mode the name
            // labels are filled once, by the two calls below.
            if (!readOnly)
            {
                sageCustomersLookUp1.EditValueChanged += new EventHandler(sageCustomersLookUp1_EditValueChanged);
                sageNominalLookUp1.EditValueChanged += new EventHandler(sageNominalLookUp1_EditValueChanged);   
            }

            // Shows the names for the codes already stored in ParameterInfo when the control
            // opens.
            GetCustomerName(ComponentManager.ParameterInfo.CustomerAccountNumber);
            GetNominalName(ComponentManager.ParameterInfo.TillDifferenceNominal );

            // Reset is offered only to a full-access login with no pending transactions, and the
            // warning only to a full-access login with pending ones. At most one of the two is
            // ever visible.
            resetDefaultLinkLabel.Visible = SageService.IsFullAccessLogin && !ComponentManager.HasPendingTransactions();
            warningPanel.SetPendingTransactionWarningLayout();
            warningPanel.Visible = SageService.IsFullAccessLogin && ComponentManager.HasPendingTransactions();
        }

        /// <summary>
        /// Refreshes the nominal name label whenever the selected code changes. Lookup failures are
        /// shown in the label by GetNominalName rather than raised.
        /// </summary>
        private void sageNominalLookUp1_EditValueChanged(object sender, EventArgs e)
        {
            try
            {
                CursorBusy();
                GetNominalName(sageNominalLookUp1.Text);
            }
            catch (Exception ex)
            {
                HandleError(ex);
            }
            finally
            {
                CursorDefault();
            }
        }

        private void sageCustomersLookUp1_EditValueChanged(object sender, EventArgs e)
        {
            try
            {
                CursorBusy();
                GetCustomerName(sageCustomersLookUp1.Text);
            }
            catch (Exception ex)
            {
                HandleError(ex);
            }
            finally
            {
                CursorDefault();
            }
        }

        /// <summary>
        /// If the user declines the confirmation, the method returns early; the finally block still
        /// restores the cursor and the flag stays unchanged.
        /// </summary>
        private void resetDefaultLinkLabel_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            try
            {
                CursorBusy();
                if (!MyMessageBox.IsConfirmed("Are you sure you want to re-set default mapping?"))
                    return;

                LoadDefaults();
                _mappingHasBeenReset = true;
            }
            catch (Exception ex)
            {
                HandleError(ex);
            }
            finally
            {
                CursorDefault();
            }
        }

        /// <summary>
        /// Nothing changes if ValidateForDelete throws. Pending edits are committed first so the
        /// link is validated in its current state, and the link is recorded as deleted before it is
        /// removed from the shared collection.
        /// </summary>
        private void deleteItemLinkLabel_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            try
            {
                CursorBusy();

                // The message of this exception reaches the user through HandleError.
                if (transactionTypeLinkGrid1.CurrentTransactionTypeLink == null)
                    throw new Exception("There is no item selected on the gird!");

                transactionTypeLinkGrid1.EndEdits();
                transactionTypeLinkGrid1.CurrentTransactionTypeLink.ValidateForDelete();
                DeletedTransactionTypeLinks.Add(transactionTypeLinkGrid1.CurrentTransactionTypeLink);
                ComponentManager.RCTransactionTypeLinks.Remove(transactionTypeLinkGrid1.CurrentTransactionTypeLink);
                transactionTypeLinkGrid1.RefreshGridRows();
            }
            catch (Exception ex)
            {
                HandleError(ex);
            }
            finally
            {
                CursorDefault();
            }
        }

        /// <summary>
        /// Returns true when the label shows a valid state; an empty code counts as success and
        /// shows a placeholder. A failed lookup puts the exception message in red and returns
        /// false, which Wizard_Validate uses to decide whether the form has errors.
        /// </summary>
        private bool GetCustomerName(string customerCode)
        {
            try
            {
                if (string.IsNullOrEmpty(customerCode))
                    customerNameLabel.Text = "<No Customer Selected>";
                else
                    customerNameLabel.Text = MySage.GetCustomerAccount(customerCode).Fields.Item("NAME").Value.ToString();

                customerNameLabel.ForeColor = Color.Black;
                return true;
            }
            catch (Exception ex)
            {
                customerNameLabel.Text = ex.Message;
                customerNameLabel.ForeColor = Color.Red;
                return false;
            }
        }

        /// <summary>
        /// Works the same way as GetCustomerName, but for the nominal code and nominalNameLabel.
        /// </summary>
        private bool GetNominalName(string nominalCode)
        {
            try
            {
                if (string.IsNullOrEmpty(nominalCode))
                    nominalNameLabel.Text = "<No Nominal Selected>";
                else
                    nominalNameLabel.Text = MySage.GetNominalCode(nominalCode).Fields.Item("NAME").Value.ToString();

                nominalNameLabel.ForeColor = Color.Black;
                return true;
            }
            catch (Exception ex)
            {
                nominalNameLabel.Text = ex.Message;
                nominalNameLabel.ForeColor = Color.Red;
                return false;
            }
        }

        /// <summary>
        /// Shows the grid's error column, for example after a failed validation elsewhere.
        /// </summary>
        public void ShowErrorColumn()
        {
            transactionTypeLinkGrid1.TriggerErrorColumn(true);
        }

        public void ResizeControl()
        {
            transactionTypeLinkGrid1.ResizeColums();
        }

        /// <summary>
        /// Does not set MappingHasBeenReset; only the reset link does that.
        /// </summary>
        public void LoadDefaults()
        {
            transactionTypeLinkGrid1.LoadDefaults();
        }

        /// <summary>
        /// Runs every check before throwing, so all bad rows and both labels are marked at once.
        /// The throw tells the caller to stop.
        /// </summary>
        public void Wizard_Validate()
        {
            // Drops a partly entered new row so it is neither committed nor validated.
            if (transactionTypeLinkGrid1.InsertionRow != null) 
                transactionTypeLinkGrid1.InsertionRow.CancelEdit();

            transactionTypeLinkGrid1.EndEdits();

            bool formHasErrors = false;
            // The loop keeps going after a failure. For example, with three links where only the
            // second fails, the second gets an ErrorMessage and the third is still checked.
            foreach (RCTransactionTypeLink transTypeLink in ComponentManager.RCTransactionTypeLinks)
            {
                try
                {
                    transTypeLink.Validate(true);
                }
                catch (Exception ex)
                {
                    formHasErrors = true;
                    transTypeLink.ErrorMessage = ex.Message;
                }
            }

            // Passes whether any row failed, so the error column appears only when there is
            // something to show.
            transactionTypeLinkGrid1.TriggerErrorColumn(formHasErrors);

            // Needed because GetCustomerName treats an empty code as success, so a missing account
            // would otherwise pass validation.
            if (string.IsNullOrEmpty(sageCustomersLookUp1.Text))
            {
                customerNameLabel.Text = "No Customer Account Specified!";
                customerNameLabel.ForeColor = Color.Red;
                formHasErrors = true;
            }
            else if (!GetCustomerName(sageCustomersLookUp1.Text))
                formHasErrors = true;

            if (string.IsNullOrEmpty(sageNominalLookUp1.Text))
            {
                nominalNameLabel.Text = "No Nominal Account Specified!";
                nominalNameLabel.ForeColor = Color.Red;
                formHasErrors = true;
            }
            else if (!GetNominalName(sageNominalLookUp1.Text))
                formHasErrors = true;

            // A single generic message is thrown here; the specific reasons are already shown in
            // the grid and the labels.
            if (formHasErrors)
                throw new Exception("Please specify all information!");
        }

        #region Other Code

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // Releases the designer's components container only during an explicit dispose, then
            // lets the base class finish.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.groupControl1 = new DevExpress.XtraEditors.GroupControl();
            this.deleteItemLinkLabel = new System.Windows.Forms.LinkLabel();
            this.resetDefaultLinkLabel = new System.Windows.Forms.LinkLabel();
            this.transactionTypeLinkGrid1 = new Obtaza.PrideLia.Retail.UI.Grids.TransactionTypeLinkGrid();
            this.dataRowTemplate1 = new Xceed.Grid.DataRow();
            this.groupByRow1 = new Xceed.Grid.GroupByRow();
            this.columnManagerRow1 = new Xceed.Grid.ColumnManagerRow();
            this.groupControl2 = new DevExpress.XtraEditors.GroupControl();
            this.sageNominalLookUp1 = new Obtaza.PrideLia.UI.LookUps.SageNominalLookUp();
            this.narrativePrefixTextEdit = new DevExpress.XtraEditors.TextEdit();
            this.labelControl3 = new DevExpress.XtraEditors.LabelControl();
            this.nominalNameLabel = new DevExpress.XtraEditors.LabelControl();
            this.customerNameLabel = new DevExpress.XtraEditors.LabelControl();
            this.labelControl2 = new DevExpress.XtraEditors.LabelControl();
            this.labelControl1 = new DevExpress.XtraEditors.LabelControl();
            this.warningPanel = new Obtaza.PrideLia.UI.Controls.TitlePanel();
            this.sageCustomersLookUp1 = new Obtaza.PrideLia.UI.LookUps.SageCustomersLookUp();
            ((System.ComponentModel.ISupportInitialize)(this.groupControl1)).BeginInit();
            this.groupControl1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.transactionTypeLinkGrid1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.dataRowTemplate1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.columnManagerRow1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.groupControl2)).BeginInit();
            this.groupControl2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.sageNominalLookUp1.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.narrativePrefixTextEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.sageCustomersLookUp1.Properties)).BeginInit();
            this.SuspendLayout();
            // 
            // groupControl1
            // 
            this.groupControl1.Controls.Add(this.deleteItemLinkLabel);
            this.groupControl1.Controls.Add(this.resetDefaultLinkLabel);
            this.groupControl1.Controls.Add(this.transactionTypeLinkGrid1);
            this.groupControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.groupControl1.Location = new System.Drawing.Point(0, 58);
            this.groupControl1.Name = "groupControl1";
            this.groupControl1.Size = new System.Drawing.Size(672, 274);
            this.groupControl1.TabIndex = 1;
            this.groupControl1.Text = "Transaction Type Link Details";
            // 
            // deleteItemLinkLabel
            // 
            this.deleteItemLinkLabel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.deleteItemLinkLabel.AutoSize = true;
            this.deleteItemLinkLabel.Location = new System.Drawing.Point(584, 6);
            this.deleteItemLinkLabel.Name = "deleteItemLinkLabel";
            this.deleteItemLinkLabel.Size = new System.Drawing.Size(83, 13);
            this.deleteItemLinkLabel.TabIndex = 12;
            this.deleteItemLinkLabel.TabStop = true;
            this.deleteItemLinkLabel.Text = "Delete Selected";
            this.deleteItemLinkLabel.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.deleteItemLinkLabel_LinkClicked);
            // 
            // resetDefaultLinkLabel
            // 
            this.resetDefaultLinkLabel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.resetDefaultLinkLabel.AutoSize = true;
            this.resetDefaultLinkLabel.Location = new System.Drawing.Point(453, 6);
            this.resetDefaultLinkLabel.Name = "resetDefaultLinkLabel";
            this.resetDefaultLinkLabel.Size = new System.Drawing.Size(125, 13);
            this.resetDefaultLinkLabel.TabIndex = 8;
            this.resetDefaultLinkLabel.TabStop = true;
            this.resetDefaultLinkLabel.Text = "Reset to default mapping";
            this.resetDefaultLinkLabel.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.resetDefaultLinkLabel_LinkClicked);
            // 
            // transactionTypeLinkGrid1
            // 
            this.transactionTypeLinkGrid1.DataRowTemplate = this.dataRowTemplate1;
            this.transactionTypeLinkGrid1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.transactionTypeLinkGrid1.FixedHeaderRows.Add(this.groupByRow1);
            this.transactionTypeLinkGrid1.FixedHeaderRows.Add(this.columnManagerRow1);
            this.transactionTypeLinkGrid1.GroupByRowBaseColor = System.Drawing.Color.FromArgb(((int)(((byte)(99)))), ((int)(((byte)(177)))), ((int)(((byte)(177)))));
            this.transactionTypeLinkGrid1.GroupByRowVisible = true;
            this.transactionTypeLinkGrid1.InsertionRow = null;
            this.transactionTypeLinkGrid1.IsReadOnly = true;
            this.transactionTypeLinkGrid1.Location = new System.Drawing.Point(2, 22);
            this.transactionTypeLinkGrid1.Name = "transactionTypeLinkGrid1";
            this.transactionTypeLinkGrid1.Size = new System.Drawing.Size(668, 250);
            this.transactionTypeLinkGrid1.TabIndex = 0;
            this.groupByRow1.Visible = false;
            // 
            // groupControl2
            // 
            this.groupControl2.Controls.Add(this.sageCustomersLookUp1);
            this.groupControl2.Controls.Add(this.sageNominalLookUp1);
            this.groupControl2.Controls.Add(this.narrativePrefixTextEdit);
            this.groupControl2.Controls.Add(this.labelControl3);
            this.groupControl2.Controls.Add(this.nominalNameLabel);
            this.groupControl2.Controls.Add(this.customerNameLabel);
            this.groupControl2.Controls.Add(this.labelControl2);
            this.groupControl2.Controls.Add(this.labelControl1);
            this.groupControl2.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.groupControl2.Location = new System.Drawing.Point(0, 332);
            this.groupControl2.Name = "groupControl2";
            this.groupControl2.Size = new System.Drawing.Size(672, 104);
            this.groupControl2.TabIndex = 2;
            this.groupControl2.Text = "Sage Integration Settings";
            // 
            // sageNominalLookUp1
            // 
            this.sageNominalLookUp1.Location = new System.Drawing.Point(217, 52);
            this.sageNominalLookUp1.Name = "sageNominalLookUp1";
            this.sageNominalLookUp1.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.sageNominalLookUp1.Properties.DropDownRows = 20;
            this.sageNominalLookUp1.Properties.NullText = "";
            this.sageNominalLookUp1.Properties.PopupWidth = 300;
            this.sageNominalLookUp1.Size = new System.Drawing.Size(100, 20);
            this.sageNominalLookUp1.TabIndex = 4;
            // 
            // narrativePrefixTextEdit
            // 
            this.narrativePrefixTextEdit.Location = new System.Drawing.Point(217, 78);
            this.narrativePrefixTextEdit.Name = "narrativePrefixTextEdit";
            this.narrativePrefixTextEdit.Properties.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper;
            this.narrativePrefixTextEdit.Size = new System.Drawing.Size(100, 20);
            this.narrativePrefixTextEdit.TabIndex = 7;
            // 
            // labelControl3
            // 
            this.labelControl3.Location = new System.Drawing.Point(16, 81);
            this.labelControl3.Name = "labelControl3";
            this.labelControl3.Size = new System.Drawing.Size(175, 13);
            this.labelControl3.TabIndex = 6;
            this.labelControl3.Text = "Posted transaction narrative prefix :";
            // 
            // nominalNameLabel
            // 
            this.nominalNameLabel.Location = new System.Drawing.Point(323, 55);
            this.nominalNameLabel.Name = "nominalNameLabel";
            this.nominalNameLabel.Size = new System.Drawing.Size(113, 13);
            this.nominalNameLabel.TabIndex = 5;
            this.nominalNameLabel.Text = "<No Nominal Selected>";
            // 
            // customerNameLabel
            // 
            this.customerNameLabel.Location = new System.Drawing.Point(323, 29);
            this.customerNameLabel.Name = "customerNameLabel";
            this.customerNameLabel.Size = new System.Drawing.Size(122, 13);
            this.customerNameLabel.TabIndex = 2;
            this.customerNameLabel.Text = "<No Customer Selected>";
            // 
            // labelControl2
            // 
            this.labelControl2.Location = new System.Drawing.Point(16, 55);
            this.labelControl2.Name = "labelControl2";
            this.labelControl2.Size = new System.Drawing.Size(195, 13);
            this.labelControl2.TabIndex = 3;
            this.labelControl2.Text = "Nominal Code for Till Difference Posting :";
            // 
            // labelControl1
            // 
            this.labelControl1.Location = new System.Drawing.Point(16, 29);
            this.labelControl1.Name = "labelControl1";
            this.labelControl1.Size = new System.Drawing.Size(171, 13);
            this.labelControl1.TabIndex = 0;
            this.labelControl1.Text = "EPoS Customer Reference in Sage :";
            // 
            // warningPanel
            // 
            this.warningPanel.Dock = System.Windows.Forms.DockStyle.Top;
            this.warningPanel.Location = new System.Drawing.Point(0, 0);
            this.warningPanel.Name = "warningPanel";
            this.warningPanel.Size = new System.Drawing.Size(672, 58);
            this.warningPanel.SubTitle = "Form Sub Title";
            this.warningPanel.TabIndex = 6;
            this.warningPanel.Title = "Form Title";
            this.warningPanel.TitleForeColor = System.Drawing.Color.Teal;
            this.warningPanel.TitleImage = null;
            // 
            // sageCustomersLookUp1
            // 
            this.sageCustomersLookUp1.Location = new System.Drawing.Point(217, 26);
            this.sageCustomersLookUp1.Name = "sageCustomersLookUp1";
            this.sageCustomersLookUp1.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.sageCustomersLookUp1.Properties.DropDownRows = 20;
            this.sageCustomersLookUp1.Properties.NullText = "";
            this.sageCustomersLookUp1.Properties.PopupWidth = 300;
            this.sageCustomersLookUp1.Size = new System.Drawing.Size(100, 20);
            this.sageCustomersLookUp1.TabIndex = 1;
            // 
            // ManageTransactionTypeLinkControl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.groupControl1);
            this.Controls.Add(this.groupControl2);
            this.Controls.Add(this.warningPanel);
            this.Name = "ManageTransactionTypeLinkControl";
            this.Size = new System.Drawing.Size(672, 436);
            ((System.ComponentModel.ISupportInitialize)(this.groupControl1)).EndInit();
            this.groupControl1.ResumeLayout(false);
            this.groupControl1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.transactionTypeLinkGrid1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.dataRowTemplate1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.columnManagerRow1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.groupControl2)).EndInit();
            this.groupControl2.ResumeLayout(false);
            this.groupControl2.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.sageNominalLookUp1.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.narrativePrefixTextEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.sageCustomersLookUp1.Properties)).EndInit();
            this.ResumeLayout(false);

        }
        #endregion
        #endregion
    }  
}
