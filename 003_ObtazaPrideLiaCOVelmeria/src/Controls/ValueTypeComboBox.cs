/*
 * A drop-down list offering the four ValueTypeEnum values, stored as enums, in declaration order,
 * so here index and value coincide.
 */
using System.Windows.Forms;

namespace Obtaza.PrideLia.COVelmeria.Controls
{
    #region ValueTypeComboBox

    public class ValueTypeComboBox : ComboBox
    {
        #region Public Methods

        public ValueTypeComboBox()
        {
            this.DropDownStyle = ComboBoxStyle.DropDownList;
            this.Items.Add(ValueTypeEnum.Actual);
            this.Items.Add(ValueTypeEnum.Budget);
            this.Items.Add(ValueTypeEnum.VarianceYear);
            this.Items.Add(ValueTypeEnum.VarianceBudget);
        }

        #endregion
    }

    #endregion
}
