/*
 * A drop-down list that only accepts its fixed PeriodTypeEnumX entries, stored as enum values; the
 * list order differs from the enum's numbering, so callers should read SelectedItem rather than
 * treat SelectedIndex as the value.
 */
using System.Windows.Forms;

namespace Obtaza.PrideLia.COVelmeria.Controls
{
    #region PeriodTypeComboBox

    public class PeriodTypeComboBox : ComboBox
    {
        #region Public Methods

        public PeriodTypeComboBox()
        {
            this.DropDownStyle = ComboBoxStyle.DropDownList;
            this.Items.Add(PeriodTypeEnumX.Month);
            this.Items.Add(PeriodTypeEnumX.Quarter);
            // From here index and value part ways: PeriodToDateMonth is at index 2 but has value
            // 3, and YearToDateCalc is listed before CostOverSalesRatio.
            this.Items.Add(PeriodTypeEnumX.PeriodToDateMonth);
            this.Items.Add(PeriodTypeEnumX.PeriodToDateQuarter);
            this.Items.Add(PeriodTypeEnumX.PeriodToDateYear);
            this.Items.Add(PeriodTypeEnumX.YearToDateCalc);
            this.Items.Add(PeriodTypeEnumX.CostOverSalesRatio);
        }

        #endregion
    }

    #endregion
}
