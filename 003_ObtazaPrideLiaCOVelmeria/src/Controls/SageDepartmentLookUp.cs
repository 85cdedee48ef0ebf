/*
 * A lookup bound to the department list from SageService, showing DisplayName and storing
 * Reference as the value, with the Reference and Name columns in its popup.
 */
using System;
using DevExpress.XtraEditors.Popup;
using Obtaza.PrideLia.UI.LookUps;

namespace Obtaza.PrideLia.COVelmeria.Controls
{
    public class SageDepartmentLookUp : LookUpBase
    {
        public void DataBind()
        {
            this.Properties.DataSource = SageService.SageDepartments;
            this.Properties.DisplayMember = "DisplayName";
            this.Properties.ValueMember = "Reference";

            this.SetDropDownRows(SageService.SageDepartments.Count);

           // The first department is preselected, which requires the list to hold at least one
           // entry.
           this.EditValue = SageService.SageDepartments[0].Reference;
        }

        /// <summary>
        /// Errors while setting up columns are ignored, so the popup still opens.
        /// </summary>
        protected override PopupBaseForm CreatePopupForm()
        {
            PopupBaseForm r = base.CreatePopupForm();
            try
            {
                this.HideAllColumns();

                this.ShowColumn("Reference", "Reference", 120);
                this.ShowColumn("Name", "Name", 120);
            }
            catch (Exception)
            {
                // Ignore
            }

            return r;
        }
    }
}
