/*
 * Lookup for nominal codes loaded through SageService.LoadNominalCodes, keyed and displayed by
 * reference, with a popup that shows only the code and name columns.
 */
using Obtaza.PrideLia.SageLink;
using DevExpress.XtraEditors.Popup;
using System;

namespace Obtaza.PrideLia.UI.LookUps
{
    public class SageNominalLookUp : LookUpBase
    {
        #region Public Methods
        public void DataBind()
        {
            Properties.ValueMember = "Reference";
            Properties.DisplayMember = "Reference";
            Properties.AutoSearchColumnIndex = 0;
            DataBind(SageService.LoadNominalCodes());
        }
        #endregion

        #region Protected Methods
        protected override PopupBaseForm CreatePopupForm()
        {
            PopupBaseForm frm = base.CreatePopupForm();

            try
            {
                // Columns are reset each time the popup form is created. An exception while doing
                // so is swallowed, and the form is still returned.
                HideAllColumns();

                ShowColumn("Reference", "Code", 70);
                ShowColumn("Name", "Name", 120);
            }
            catch (Exception ex)
            {
            }

            return frm;
        }
        #endregion
    }
}
