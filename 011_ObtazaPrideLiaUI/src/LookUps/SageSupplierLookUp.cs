/*
 * Lookup for supplier accounts loaded through SageService.LoadSuppliers, keyed and displayed by
 * account reference, with a popup that shows only the reference and name columns.
 */
using Obtaza.PrideLia.SageLink;
using DevExpress.XtraEditors.Popup;
using System;

namespace Obtaza.PrideLia.UI.LookUps
{
    public class SageSupplierLookUp : LookUpBase
    {
        #region Public Methods
        public void DataBind()
        {
            // Value and display both use the account reference, while the popup still shows the
            // account name beside it.
            Properties.ValueMember = "AccountReference";
            Properties.DisplayMember = "AccountReference";
            Properties.AutoSearchColumnIndex = 0;
            DataBind(SageService.LoadSuppliers());
        }
        #endregion

        #region Protected Methods
        protected override PopupBaseForm CreatePopupForm()
        {
            PopupBaseForm frm = base.CreatePopupForm();

            try
            {
                HideAllColumns();

                ShowColumn("AccountReference", "A/C Ref.", 70);
                ShowColumn("AccountName", "A/C Name", 120);
            }
            catch (Exception ex)
            {
            }

            return frm;
        } 
        #endregion
    }
}
