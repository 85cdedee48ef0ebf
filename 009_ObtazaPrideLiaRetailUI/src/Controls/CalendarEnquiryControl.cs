using System;
using System.Windows.Forms;
using Obtaza.PrideLia.BusinessObjects;
using Obtaza.PrideLia.UI.Controls;

namespace Obtaza.PrideLia.Retail.UI.Controls
{
    /// <summary>
    /// A month as six weeks of day cells; each cell shows the day's status icon for the restaurant
    /// (or all restaurants) and its description as a tool tip.
    /// </summary>
    public class CalendarEnquiryControl : UserControlBase
    {
        #region Fields
        private readonly TableLayoutPanel _table = new TableLayoutPanel();
        private readonly ToolTip _toolTip = new ToolTip();
        private readonly Label[] _cells = new Label[49];
        #endregion

        #region Constructors
        public CalendarEnquiryControl()
        {
            _table.Dock = DockStyle.Fill;
            _table.ColumnCount = 7;
            _table.RowCount = 7;
            for (int i = 0; i < 7; i++)
            {
                _table.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 100f / 7));
                _table.RowStyles.Add(new RowStyle(SizeType.Percent, 100f / 7));
            }
            for (int i = 0; i < _cells.Length; i++)
            {
                _cells[i] = new Label();
                _cells[i].Dock = DockStyle.Fill;
                _cells[i].TextAlign = System.Drawing.ContentAlignment.BottomCenter;
                _cells[i].ImageAlign = System.Drawing.ContentAlignment.TopCenter;
                _table.Controls.Add(_cells[i], i % 7, i / 7);
            }
            Controls.Add(_table);
        }
        #endregion

        #region Public Methods
        /// <summary>
        /// The first row names the week days, the other six show the days from the calendar start
        /// of the month.
        /// </summary>
        public void InititalizeControl(SysShop shop, DateTime month)
        {
            DayTranStatusInfos days = new DayTranStatusInfos(month);
            for (int i = 0; i < 42; i++)
            {
                DayTranStatusInfo day = days[i];
                if (i < 7)
                    _cells[i].Text = day.TransactionDate.ToString("ddd");
                Label cell = _cells[i + 7];
                cell.Text = day.TransactionDate.Day.ToString();
                cell.Enabled = day.IsCurrentMonth;
                cell.Image = day.GetIcon(shop);
                _toolTip.SetToolTip(cell, day.GetDescription(shop));
            }
        }
        #endregion
    }
}
