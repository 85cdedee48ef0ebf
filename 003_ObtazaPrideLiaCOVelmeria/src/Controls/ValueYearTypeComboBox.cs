/*
 * A drop-down list offering only Current and Previous as enum values; AllPeriodsToDate is not
 * offered.
 */
using System.Windows.Forms;

namespace Obtaza.PrideLia.COVelmeria.Controls
{
    #region ValueYearTypeComboBox

    public class ValueYearTypeComboBox : ComboBox
    {
        #region Public Methods

        public ValueYearTypeComboBox()
        {
            this.DropDownStyle = ComboBoxStyle.DropDownList;
            this.Items.Add(ValueYearEnum.Current);
            this.Items.Add(ValueYearEnum.Previous);
        }

        #endregion
    }

    #endregion
}
