/*
 * A drop-down list of two captions, Revenue/Cost for profit and loss or Asset/Liability otherwise,
 * whose SelectedItem maps list positions to ReportItemType values.
 */
using System;
using System.Windows.Forms;

namespace Obtaza.PrideLia.COVelmeria.Controls
{
    #region ReportItemTypeComboBox

    public class ReportItemTypeComboBox : ComboBox
    {
        #region Public Methods

        /// <summary>
        /// This hides ComboBox.SelectedItem only when accessed through this type. The getter turns
        /// index 0 into RevenueAssets and 1 into CostLiabilities, and returns null when nothing is
        /// selected. The setter uses the numeric value as the index and clears the selection on
        /// null.
        /// </summary>
        public new Object SelectedItem
        {
            get
            {
                if (this.SelectedIndex < 0)
                {
                    return null;
                }

                return (ReportItemType)this.SelectedIndex;
            }
            set
            {
                if (value == null)
                {
                    this.SelectedIndex = -1;
                    return;
                }

                this.SelectedIndex = Convert.ToInt32(value);
            }
        }

        public ReportItemTypeComboBox(ReportTypeEnum reportType)
        {
            this.DropDownStyle = ComboBoxStyle.DropDownList;

            // The captions depend on the report type passed to the constructor, but their
            // positions line up with the same two enum values either way.
            if (reportType == ReportTypeEnum.ProfitAndLoss)
            {
                this.Items.Add("Revenue");
                this.Items.Add("Cost");
            }
            else
            {
                this.Items.Add("Asset");
                this.Items.Add("Liability");
            }
        }

        #endregion
    }

    #endregion
}
