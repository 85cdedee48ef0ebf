/*
 * Shows the franchise parameters, product category mappings and tax mappings through
 * SettingsFormBase. Users without full-access login get a read-only view. InitializeControl must
 * run before the form is shown, because IsDirty and both handlers use the controls it creates.
 * Save writes all three settings sets and any pending deletions in one transaction. On failure it
 * rolls back and restores row states, and Cancel discards edits by reloading the shared settings
 * after the user confirms.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using Obtaza.Data.Core;
using Obtaza.PrideLia.Franchise.BusinessObjects;
using Obtaza.PrideLia.Franchise.DTS;
using Obtaza.PrideLia.Franchise.SageLink;
using Obtaza.PrideLia.Franchise.UI.Controls;
using Obtaza.PrideLia.UI.Forms;
using Obtaza.Windows.Forms;
using static SageL50Shell.Core.Component;
using Obtaza.PrideLia.SageLink;

namespace Obtaza.PrideLia.Franchise.UI.Forms
{
    public partial class SettingForm : Obtaza.PrideLia.UI.Forms.SettingsFormBase
    {
        /// <summary>
        /// These three controls are created in InitializeControl and are null until then.
        /// </summary>
        private ManageParameterControl _parameterControl;
        private ManageProductCategoryControl _mappingControl;
        private ManageTaxMappingControl _mappingControl2;

        /// <summary>
        /// True when any of the three shared settings sets reports unsaved changes, or when either
        /// mapping control holds rows waiting to be deleted.
        /// </summary>
        private bool IsDirty
        {
            get
            {
                if (Obtaza.PrideLia.Franchise.ComponentManager.ParameterInfo.IsDirty) return true;
                if (Obtaza.PrideLia.Franchise.ComponentManager.FCProductCategorys.IsDirty) return true;
                if (Obtaza.PrideLia.Franchise.ComponentManager.FCTaxCodes.IsDirty) return true;
                if (_mappingControl.DeletedCategrories.Count > 0) return true;
                if (_mappingControl2.DeletedTaxCodes.Count > 0) return true;
                return false;
            }
        }

        #region Windows Form Designer generated code

        public SettingForm()
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
		}

        public void InitializeControl()
        {
            // Loads the shared settings before the controls are built. Cancel calls the same
            // method to throw away edits.
            Obtaza.PrideLia.Franchise.ComponentManager.RefreshSettings();
            bool isReadOnly = !SageService.IsFullAccessLogin;

            _parameterControl = new ManageParameterControl();
            _mappingControl = new ManageProductCategoryControl();
            _mappingControl2 = new ManageTaxMappingControl();

            // The read-only flag goes both to the base form and to each control.
            base.InitializeControl("Manage Franchise Settings", _parameterControl, _mappingControl, _mappingControl2, isReadOnly);
            if (isReadOnly)
            {
                Text = "View Franchise Settings (Read Only)";
            }
            _parameterControl.InititalizeControl(isReadOnly);
            _mappingControl.InitializeControl(isReadOnly);
            _mappingControl2.InitializeControl(isReadOnly);

            // Handlers are attached last, after every control is initialised.
            SettingsFormCancelButtonClicked += new SettingsFormCancelButtonClickedEventHandler(SettingForm_SettingsFormCancelButtonClicked);
            SettingsFormSaveButtonClicked += new SettingsFormSaveButtonClickedEventHandler(SettingForm_SettingsFormSaveButtonClicked);
        }

        #endregion

        #region Control Event Handlers

        private void SettingForm_SettingsFormSaveButtonClicked(object sender, EventArgs e)
        {
            // The records a rolled-back save wrote are marked saved; they take back their states
            // so that the next save writes them again.
            OleDbRowStates states = new OleDbRowStates();
            states.Keep(Obtaza.PrideLia.Franchise.ComponentManager.ParameterInfo);
            states.Keep(Obtaza.PrideLia.Franchise.ComponentManager.FCProductCategorys);
            states.Keep(Obtaza.PrideLia.Franchise.ComponentManager.FCTaxCodes);
            try
            {
                // When nothing has changed no transaction is opened, but the pending mapping
                // refresh below still runs.
                if (IsDirty)
                {
                    DataServer.BeginTransaction();
                    Obtaza.PrideLia.Franchise.ComponentManager.ParameterInfo.Update();

                    // A reset mapping empties the table before deletions and UpdateAll, so
                    // UpdateAll then writes every row into an empty table within the same
                    // transaction.
                    if (_mappingControl.MappingHasBeenReset)
                    {
                        Obtaza.PrideLia.Franchise.ComponentManager.FCProductCategorys.TruncateTable();
                    }
                    DeleteCategroies();

                    // A false result shows the error column and throws, which rolls back
                    // everything above, including the parameter update and any truncation.
                    if (!Obtaza.PrideLia.Franchise.ComponentManager.FCProductCategorys.UpdateAll())
                    {
                        _mappingControl.ShowErrorColumn();
                        throw new Exception("Some Transaction Type setting is invalid, refer to error message column for further details");
                    }

                    if (_mappingControl2.MappingHasBeenReset)
                    {
                        Obtaza.PrideLia.Franchise.ComponentManager.FCTaxCodes.TruncateTable();
                    }
                    DeleteTaxCodes();

                    if (!Obtaza.PrideLia.Franchise.ComponentManager.FCTaxCodes.UpdateAll())
                    {
                        _mappingControl2.ShowErrorColumn();
                        throw new Exception("Some Tax Mapping setting is invalid, refer to error message column for further details");
                    }


                    // The deletion lists are cleared only after both updates succeed, so IsDirty
                    // stops counting them once the save completes.
                    _mappingControl.DeletedCategrories.Clear();
                    _mappingControl2.DeletedTaxCodes.Clear();
                    DataServer.Commit();
                }
                // Runs after a commit and also when nothing was dirty.
                TransactionManager.RefreshPeningMapping();
            }
            catch (Exception exception)
            {
                // Rolls back the transaction, gives the rows back their earlier states so a later
                // save writes them again, then rethrows to the caller.
                DataServer.Rollback();
                states.Restore();
                throw exception;
            }
        }

        /// <summary>
        /// A clean form closes without a prompt. A dirty one asks first: confirming reloads the
        /// settings, and declining sets Cancel to keep the dialog open.
        /// </summary>
        private void SettingForm_SettingsFormCancelButtonClicked(object sender, CancelEventArgs e)
        {
            if (IsDirty)
            {
                if (MyMessageBox.ConfirmCancel())
                {
                    Obtaza.PrideLia.Franchise.ComponentManager.RefreshSettings();
                }
                else
                {
                    e.Cancel = true;
                }
            }
        }

        #endregion

        #region Private Methods

        /// <summary>
        /// Each deletion has its own try block, so a failed delete is reported and the loop goes
        /// on, and the save's transaction is not aborted by it.
        /// </summary>
        private void DeleteCategroies()
        {
            foreach (FCProductCategory category in _mappingControl.DeletedCategrories)
            {
                try
                {
                    FCProductCategorys.DeleteFull(category);
                }
                catch (Exception exception)
                {
                    // For a code of ABC this reads "Could not delete category: [ABC]", then a
                    // blank line, then "Error Message:" with the exception text on the next line.
                    AdvancedErrorMessageForm.HandleHerror(string.Format("Could not delete category: [{1}]{0}{0}Error Message:{0}{2}",
                        Environment.NewLine,
                        category.CategoryCode,
                        exception.Message));
                }
            }
        }

        private void DeleteTaxCodes()
        {
            foreach (FCTaxCode taxCode in _mappingControl2.DeletedTaxCodes)
            {
                try
                {
                    // The deletion is made by TaxCodeID through the deleted-codes collection
                    // itself.
                    _mappingControl2.DeletedTaxCodes.Delete(taxCode.TaxCodeID);
                }
                catch (Exception exception)
                {
                    AdvancedErrorMessageForm.HandleHerror(string.Format("Could not delete tax code: [{1}]{0}{0}Error Message:{0}{2}",
                        Environment.NewLine,
                        taxCode.TaxCodeName,
                        exception.Message));
                }
            }
        }

        #endregion
    }
}
