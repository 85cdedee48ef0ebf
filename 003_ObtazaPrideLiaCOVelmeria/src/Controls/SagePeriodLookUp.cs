/*
 * A lookup bound to the SageService period list, with PeriodNo as the value and PeriodName as the
 * display. It starts with no selection, and its popup shows number, name, start date and end date.
 */
using System;
using DevExpress.XtraEditors.Popup;
using Obtaza.PrideLia.UI.LookUps;

namespace Obtaza.PrideLia.COVelmeria.Controls
{
    #region SagePeriodLookUp

    internal class SagePeriodLookUp : LookUpBase
    {
        /// <summary>
        /// Returns -1 when nothing is chosen; otherwise the selected PeriodNo converted to int.
        /// </summary>
        public int SelectedPeriodNo
        {
            get
            {
                if (this.EditValue == null)
                {
                    return -1;
                }

                return Convert.ToInt32(this.EditValue);
            }
        }

        public void DataBind()
        {
            this.Properties.DataSource = SageService.Periods;
            this.Properties.DisplayMember = "PeriodName";
            this.Properties.ValueMember = "PeriodNo";

            this.SetDropDownRows(SageService.Periods.Count);

            // The selection is cleared after binding, so SelectedPeriodNo reads -1 until the user
            // picks a period.
            this.EditValue = null;
        }

        /// <summary>
        /// The popup shows four period columns. A failure while setting them up is swallowed so the
        /// popup still opens.
        /// </summary>
        protected override PopupBaseForm CreatePopupForm()
        {
            PopupBaseForm r = base.CreatePopupForm();
            try
            {
                this.HideAllColumns();

                this.ShowColumn("PeriodNo", "No", 30);
                this.ShowColumn("PeriodName", "Period Name", 120);
                this.ShowColumn("PeriodStartDate", "Start Date", 120);
                this.ShowColumn("PeriodEndDate", "End Date", 120);
            }
            catch (Exception)
            {
                // Ignore
            }

            return r;
        }

    }

    #endregion
}
