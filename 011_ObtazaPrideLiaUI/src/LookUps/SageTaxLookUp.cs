/*
 * Lookup for tax codes read through MySage.GetTaxCodes, keyed and displayed by code, with a popup
 * that shows the code, the description under the caption Name, and the rate.
 */
using Obtaza.SageLine50;
using DevExpress.XtraEditors.Popup;
using System;

namespace Obtaza.PrideLia.UI.LookUps
{
    public class SageTaxLookUp : LookUpBase
    {
        #region Public Methods
        public void DataBind()
        {
            Properties.ValueMember = "Code";
            Properties.DisplayMember = "Code";
            Properties.AutoSearchColumnIndex = 0;
            DataBind(MySage.GetTaxCodes());
        }
        #endregion

        #region Protected Methods
        protected override PopupBaseForm CreatePopupForm()
        {
            PopupBaseForm frm = base.CreatePopupForm();

            try
            {
                // Every column is hidden before the three are shown, so any other fields in the
                // source stay out of the popup.
                HideAllColumns();

                ShowColumn("Code", "Code", 70);
                ShowColumn("Description", "Name", 120);
                ShowColumn("Rate", "Rate", 70);
            }
            catch (Exception ex)
            {
            }

            return frm;
        } 
        #endregion
    }
}
