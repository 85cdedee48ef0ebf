using Obtaza.PrideLia.SageLink;
using Obtaza.PrideLia.UI.LookUps;
using DevExpress.XtraEditors.Popup;
using System;

namespace Obtaza.PrideLia.Retail.UI.LookUps
{
    /// <summary>
    /// Sage bank accounts; EditValue is the bank reference.
    /// </summary>
    public class SageBankLookUp : LookUpBase
    {
        #region Public Methods
        public void DataBind()
        {
            Properties.ValueMember = "BankReference";
            Properties.DisplayMember = "BankReference";
            Properties.AutoSearchColumnIndex = 0;
            DataBind(SageService.LoadBankAccounts());
        }
        #endregion

        #region Protected Methods
        protected override PopupBaseForm CreatePopupForm()
        {
            PopupBaseForm frm = base.CreatePopupForm();

            try
            {
                HideAllColumns();

                ShowColumn("BankReference", "Code", 70);
                ShowColumn("BankName", "Name", 120);
            }
            catch (Exception)
            {
            }

            return frm;
        }
        #endregion
    }
}
