/*
 * A drop-down list offering all BSReportGroupType values in declaration order, with None first.
 * Since AssetsTotal sits at index 6 but has value 90, callers must read SelectedItem rather than
 * SelectedIndex.
 */
using System.Windows.Forms;

namespace Obtaza.PrideLia.COVelmeria.Controls
{
    public class ReportGroupTypeComboBox : ComboBox
    {
        #region Public Methods

        public ReportGroupTypeComboBox()
        {
            this.DropDownStyle = ComboBoxStyle.DropDownList;

            // Items are boxed enum values, so SelectedItem returns the BSReportGroupType itself.
            this.Items.Add(BSReportGroupType.None);
            this.Items.Add(BSReportGroupType.FixedAssets);
            this.Items.Add(BSReportGroupType.CurrentAssets);
            this.Items.Add(BSReportGroupType.CurrentLiabilities);
            this.Items.Add(BSReportGroupType.LongTermLiabilities);
            this.Items.Add(BSReportGroupType.CapitalAndReserve);
            this.Items.Add(BSReportGroupType.AssetsTotal);
            this.Items.Add(BSReportGroupType.LiablitiesTotal);
            this.Items.Add(BSReportGroupType.GrandTotal);
            this.Items.Add(BSReportGroupType.NetCurrentAssets);
            this.Items.Add(BSReportGroupType.TotalNetAssets);
        }

        #endregion
    }
}
