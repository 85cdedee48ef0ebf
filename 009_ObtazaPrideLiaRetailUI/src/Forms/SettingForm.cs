/*
 * Hosts the retail settings editor and handles its Save and Cancel events. InitializeControl
 * reloads both settings caches, decides read-only mode, builds the parameter, transaction-type
 * mapping and automated import controls, hands them to the base settings form and subscribes the
 * two handlers, so it must run before the form is used. Save writes parameters, shops and
 * transaction-type links in one data-server transaction and, if any step fails, rolls back and
 * restores the kept row states. Cancel asks for confirmation when there are unsaved changes and
 * reloads the caches if the user agrees.
 */
using System;
using Obtaza.Data.Core;

using Obtaza.PrideLia.Retail.UI.Controls;
using Obtaza.PrideLia.Retail.PersistentObjects;
using Obtaza.PrideLia.Retail.BusinessObjects;

using Obtaza.PrideLia.BusinessObjects;

using SageComponentManager = SageL50Shell.Core.Component;
using SageService = Obtaza.PrideLia.SageLink.SageService;

using Obtaza.PrideLia.UI.Forms;
using Obtaza.PrideLia.Resources;



namespace Obtaza.PrideLia.Retail.UI.Forms
{
    using ComponentManager = Obtaza.PrideLia.Retail.ComponentManager;

    public class SettingForm : Obtaza.PrideLia.UI.Forms.SettingsFormBase
    {
        #region Global Variable declarations

        /// <summary>
        /// The three controls are created in InitializeControl; IsDirty reads _mappingControl, so
        /// it needs InitializeControl to have run first.
        /// </summary>
        private ManageParameterControl _parameterControl;
        private ManageTransactionTypeLinkControl _mappingControl;
        private ManageAutoImportControl _manageAutomationControl;

        #endregion

        #region Properties
        /// <summary>
        /// True when any of the three cached setting sets reports changes, or when links wait in
        /// the mapping control's deleted list; a pending deletion alone is enough.
        /// </summary>
        private bool IsDirty
        {
            get
            {
                if (ComponentManager.ParameterInfo.IsDirty) return true;
                if (ComponentManager.RCTransactionTypeLinks.IsDirty) return true;
                if (Obtaza.PrideLia.ComponentManager.Shops.IsDirty) return true;
                if (this._mappingControl.DeletedTransactionTypeLinks.Count > 0) return (true);
                return false;
            }
        }
        #endregion

        #region Constructors
        public SettingForm()
            : base()
        {
            InitializeComponent();
        }
        #endregion

        #region Methods
        public void InitializeControl()
        {
            // Both caches are refreshed before the controls are built on them.
            Obtaza.PrideLia.ComponentManager.RefreshSettings();
            Obtaza.PrideLia.Retail.ComponentManager.RefreshSettings();

            // Read-only results in two cases: no full-access login, or a full-access login while
            // the import service is Running. Without full access no warning is shown even when the
            // service runs.
            bool isreadonly = false;

            // We can only modify settings when we have GhF acces to SQL...
            if (!SageService.IsFullAccessLogin)
                isreadonly = true;


            // Users are able to get to the settings whilst the automated import job is running. In this case warn them that 
            // no changes can be made to settingson screen 2...
            if (SageService.IsFullAccessLogin && Obtaza.PrideLia.Retail.DTS.AutoImport.Service.Status == Retail.DTS.AutoImportServiceStatusEnum.Running)
            {
                WarningForm.ShoWarningForm("The automated import is currently running, settings cannot be modified, please wait for the process to complete or cancel it, then open the settings screen again.!");
                isreadonly = true;
            }
            _parameterControl = new ManageParameterControl();
            _mappingControl = new ManageTransactionTypeLinkControl();
            _manageAutomationControl = new ManageAutoImportControl();

            // The base call receives all three controls and the read-only flag; the title passed
            // here is replaced below when read-only.
            this.InitializeControl(
                "Manage Retail Settings",
                _parameterControl,
                _mappingControl,
                _manageAutomationControl,
                isreadonly);

            if (isreadonly)
            {
                this.Text = "View Retail Settings (Read Only)";
            }

            // The second tab's icon and caption are set after the base call.
            this.TabPage2Image = Resources.Icons.File_AutoImport.ToBitmap();
            this.TabPage2Text = "Sales Automated Import Configurations";

            // Each control gets the same read-only flag as the base form.
            _parameterControl.InititalizeControl(isreadonly);
            _mappingControl.InitializeControl(isreadonly);
            _manageAutomationControl.InititalizeControl(isreadonly);

            // Subscribed at the end; each call to InitializeControl adds another pair of handlers.
            this.SettingsFormCancelButtonClicked += new Obtaza.PrideLia.UI.Forms.SettingsFormCancelButtonClickedEventHandler(SettingForm_SettingsFormCancelButtonClicked);
            this.SettingsFormSaveButtonClicked += new Obtaza.PrideLia.UI.Forms.SettingsFormSaveButtonClickedEventHandler(SettingForm_SettingsFormSaveButtonClicked);
        }

        private void SettingForm_SettingsFormSaveButtonClicked(object sender, EventArgs e)
        {
            // The records a rolled-back save wrote are marked saved; they take back their states
            // so that the next save writes them again.
            OleDbRowStates states = new OleDbRowStates();
            // Row states are kept before any write so Restore can return them after a rollback.
            states.Keep(ComponentManager.ParameterInfo);
            states.Keep(Obtaza.PrideLia.ComponentManager.Shops);
            states.Keep(ComponentManager.RCTransactionTypeLinks);
            try
            {
                // When nothing is dirty no transaction is opened and only the mapping cache
                // refresh runs.
                if (IsDirty)
                {
                    // Everything up to Commit runs in this one transaction, so a failure at any
                    // later step also undoes the parameter and shop writes.
                    SageComponentManager.DataServer.BeginTransaction();

                    // Save paramater info...
                    ComponentManager.ParameterInfo.Update();

                    // Now save all the importable shops...
                    if ((!Obtaza.PrideLia.ComponentManager.Shops.UpdateAll()))
                    {
                        // The error column is shown before throwing so the per-row messages are
                        // visible after the rollback.
                        this._manageAutomationControl.ShowErrorColumn();
                        throw new Exception("Some Shop details failed to update, refer to error message column for further details");
                    }

                    // When the mapping was reset, the stored link table is emptied before the
                    // deletions and UpdateAll below write the current links.
                    if (this._mappingControl.MappingHasBeenReset)
                    {
                        ComponentManager.RCTransactionTypeLinks.TruncateTable();
                    }


                    // Runs before the link UpdateAll; a failed deletion is reported per link and
                    // does not stop the save.
                    DeleteTranTypeLinks();

                    // Save Sales SC Transaction Mappings
                    if (!ComponentManager.RCTransactionTypeLinks.UpdateAll())
                    {
                        this._mappingControl.ShowErrorColumn();
                        throw new Exception("Some Transaction Type setting is invalid, refer to error message column for further details");
                    }

                    // Cleared only after the links save, so a failed save keeps the pending
                    // deletions for the next attempt.
                    this._mappingControl.DeletedTransactionTypeLinks.Clear();

                    SageComponentManager.DataServer.Commit();
                }

                // Refresh the transaction Mapping cache...
                TransactionManager.RefreshPeningMapping();
            }
            catch (Exception ex)
            {
                // Rollback... Removes all changes found in database
                SageComponentManager.DataServer.Rollback();
                // After the rollback the kept states are restored and the exception is rethrown to
                // whoever raised the Save event.
                states.Restore();
                throw (ex);
            }
        }

        /// <summary>
        /// Does nothing when there are no unsaved changes. Otherwise confirming reloads both caches
        /// and drops the edits, while declining sets Cancel.
        /// </summary>
        private void SettingForm_SettingsFormCancelButtonClicked(object sender, System.ComponentModel.CancelEventArgs e)
        {
            if (IsDirty)
            {
                if (Windows.Forms.MyMessageBox.ConfirmCancel())
                {
                    ComponentManager.RefreshSettings();
                    Obtaza.PrideLia.ComponentManager.RefreshSettings();
                }
                else
                {
                    // Setting Cancel tells the base settings form that the cancel was refused.
                    e.Cancel = true;
                }
            }
        }

        /// <summary>
        /// Each link is deleted by its TransactionTypeLinkID inside its own try, so one failure is
        /// reported and the loop goes on to the next link.
        /// </summary>
        private void DeleteTranTypeLinks()
        {
            foreach (RCTransactionTypeLink item in _mappingControl.DeletedTransactionTypeLinks)
            {
                try
                {
                    _mappingControl.DeletedTransactionTypeLinks.Delete(item.TransactionTypeLinkID);
                }
                catch (Exception exc)
                {
                    // {0} is the newline, {1} the link's IntegrationCode and {2} the exception
                    // message; for a code A1 the text reads "Could not delete transaction type
                    // link: [A1]", a blank line, "Error Message:", then the message.
                    AdvancedErrorMessageForm.HandleHerror(string.Format("Could not delete transaction type link: [{1}]{0}{0}Error Message:{0}{2}", Environment.NewLine, item.IntegrationCode, exc.Message));
                }
            }
        }

        #endregion

        #region Disposing

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
        #endregion

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Text = "SettingForm";
        }
        #endregion

        #region Store Items declarations
        /// <summary>
        /// Set to a new Container by InitializeComponent in this form, so Dispose disposes it.
        /// </summary>
        System.ComponentModel.IContainer components = null;
        #endregion

    }
}
