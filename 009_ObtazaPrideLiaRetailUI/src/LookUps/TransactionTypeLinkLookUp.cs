/*
 * Drop-down for choosing a transaction type link from the shared list in
 * Obtaza.PrideLia.Retail.ComponentManager, selectable either by object or by numeric ID. DataBind
 * must run before the ID setter is used, since that setter searches the bound data source and
 * clears the selection when it finds no match.
 */
using System;
using Obtaza.PrideLia.UI.LookUps;
using Obtaza.PrideLia.Retail;
using Obtaza.PrideLia.Retail.BusinessObjects;
using Obtaza.PrideLia.Retail.PersistentObjects;
using DevExpress.XtraEditors.Popup;

namespace Obtaza.PrideLia.Retail.UI.LookUps {
    public class TransactionTypeLinkLookUp : LookUpBase {
        #region SelectedTransactionTypeLink
        public RCTransactionTypeLink SelectedTransactionTypeLink {
            get {
                if (EditValue == null) { return null; };
                return (RCTransactionTypeLink)EditValue;
            }
            set { this.EditValue = value; }
        }
        #endregion
        #region SelectedTransactionTypeLinkID
        public int SelectedTransactionTypeLinkID {
            get {

                if (SelectedTransactionTypeLink == null) { return 0; };
                // The selected object is cast to PersistentRCTransactionTypeLink to read its ID; 0
                // means nothing is selected.
                return ((PersistentRCTransactionTypeLink)SelectedTransactionTypeLink).TransactionTypeLinkID;
            }
            set {
                int iLinkID = value;

                if (this.Properties.DataSource != null) {
                    // This is a linear search in which the first link with a matching ID wins. For
                    // example, setting 7 when no link has ID 7 falls through and clears the
                    // selection.
                    foreach (RCTransactionTypeLink rctl in (RCTransactionTypeLinks)this.Properties.DataSource) {
                        if (((PersistentRCTransactionTypeLink)rctl).TransactionTypeLinkID == iLinkID) {
                            this.EditValue = rctl;
                            return;
                        }
                    }
                }

                EditValue = null;
            }
        }
        #endregion

        public TransactionTypeLinkLookUp() {
        }

        public void DataBind() {
            Properties.DisplayMember = "Description";
            Properties.AutoSearchColumnIndex = 0;
            // The name is fully qualified because, inside this namespace, a bare ComponentManager
            // would resolve to Obtaza.PrideLia.Retail.UI.ComponentManager, which has no lists.
            base.DataBind(Obtaza.PrideLia.Retail.ComponentManager.RCTransactionTypeLinks);
        }

        protected override PopupBaseForm CreatePopupForm() {
            PopupBaseForm f = base.CreatePopupForm();
            {
                try {

                    // The columns are set each time the popup is created; any failure is swallowed
                    // so the popup still opens.
                    HideAllColumns();
                    ShowColumn("Description", "Transaction Type", 120);
                    ShowColumn("SageNominalCode", "Nomianl", 70);
                    ShowColumn("SageTaxRate", "Tax", 50);
                    ShowColumn("BankAccountNumber", "Bank", 70);

                }
                catch (Exception) {
                }
            }
            return f;
        }

    }
}
