/*
 * Drop-down for choosing a transaction type from the shared list in
 * Obtaza.PrideLia.Retail.ComponentManager, showing only the name in both the editor and its popup.
 */
using System;
using Obtaza.PrideLia.UI.LookUps;
using Obtaza.PrideLia.Retail;
using Obtaza.PrideLia.Retail.BusinessObjects;
using DevExpress.XtraEditors.Popup;

namespace Obtaza.PrideLia.Retail.UI.LookUps {
    public class TransactionTypeLookUp : LookUpBase {
        #region SelectedTransactionType
        public RCTransactionType SelectedTransactionType {
            get {
                // Returns null when nothing is selected; otherwise the edit value must be an
                // RCTransactionType, or the cast throws.
                if (EditValue == null) { return null; };
                return (RCTransactionType)EditValue;
            }
            set { this.EditValue = value; }
        }
        #endregion

        public TransactionTypeLookUp() {
        }

        public void DataBind() {
            Properties.DisplayMember = "TransactionName";
            Properties.AutoSearchColumnIndex = 0;
            // The name is qualified so the call reaches the Retail namespace's ComponentManager
            // rather than the UI one.
            base.DataBind(Obtaza.PrideLia.Retail.ComponentManager.RCTransactionTypes);
        }

        protected override PopupBaseForm CreatePopupForm() {
            PopupBaseForm f = base.CreatePopupForm();
            {
                try {
                    HideAllColumns();
                    ShowColumn("TransactionName", "Transaction Type", 120);

                }
                catch (Exception) {
                }
            }
            return f;
        }
    }
}
