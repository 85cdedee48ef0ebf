/*
 * Builds a six-week calendar grid of transaction status for one month, one entry per day and,
 * inside each day, one entry per shop. DayTranStatusInfos fetches a single status snapshot table
 * covering the 42 days and hands it to every DayTranStatusInfo. Each DayTranStatusInfo filters
 * that table per shop into ShopDayTranStatusInfo pending and posted counts. Day and shop entries
 * then derive a status icon and tooltip text from those counts. Days from today onward show blank,
 * and past days that fall outside the month are grayed.
 */
using System;
using System.Drawing;
using System.Text;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Data;

using Obtaza.PrideLia.BusinessObjects;
using Obtaza.PrideLia.Resources;

namespace Obtaza.PrideLia.Retail
{
    #region DayTranStatusInfos
    /// <summary>
    /// Holds 42 days in grid order, starting from the calendar start of the month, so index 0 is
    /// the first cell and may belong to the previous month.
    /// </summary>
    public class DayTranStatusInfos : List<DayTranStatusInfo>
    {
        #region Fields
        /// <summary>
        /// Only the month number of this date is passed to the day entries, so IsCurrentMonth
        /// compares months and ignores the year.
        /// </summary>
        private DateTime _month;
        /// <summary>
        /// Every day entry filters this one table by shop and date instead of running its own
        /// query.
        /// </summary>
        private DataTable _dataSource;
        #endregion

        #region Properties
        public Int32 Month
        {
            get { return _month.Month; }
        }
        public DateTime MonthDate
        {
            get { return _month; }
        }
        public DataTable DataSource
        {
            get { return _dataSource; }
        }
        #endregion

        #region Constructor
        public DayTranStatusInfos(DateTime month)
        {
            _month = month;
            
            // The first grid day comes from TransactionManager and can lie before the first of the
            // month.
            DateTime monthStart = TransactionManager.GetMonthCalendarStart(month);
            // The snapshot covers all 42 days of the grid from the start.
            _dataSource = TransactionManager.GetTransactionStatusSnapShot(monthStart, monthStart.AddDays(42));
            // 42 days make six full rows of seven; each pass adds one day and then advances
            // monthStart by one.
            for (Int32 daycount = 0; daycount < 42; daycount++)
            {
                // All days receive the same month number, which is what lets leading and trailing
                // days of neighbouring months be told apart.
                this.Add(new DayTranStatusInfo(monthStart, _dataSource, Month));
                monthStart = monthStart.AddDays(1);
            }
        }
        #endregion
    }
    #endregion

    #region DayTranStatusInfo
    /// <summary>
    /// One grid day, whose totals and status are sums over its per-shop entries.
    /// </summary>
    public class DayTranStatusInfo
    {
        #region Properties
        private Int32 _month;
        public Int32 Month
        {
            get { return _month; }
        }
        private DateTime _transactionDate;
        public DateTime TransactionDate
        {
            get { return _transactionDate; }
        }
        private ShopDayTranStatusInfos _shopDays;
        public ShopDayTranStatusInfos ShopDays
        {
            get
            {
                if (_shopDays == null)
                {
                    _shopDays = new ShopDayTranStatusInfos();
                }
                return _shopDays;
            }
        }
        public bool IsCurrentMonth
        {
            // In a January grid, the leading December days have Month 12 against _month 1 and so
            // count as outside the month.
            get { return TransactionDate.Month == _month; }
        }
        /// <summary>
        /// True as soon as one shop has neither pending nor posted rows for the day; with no shops
        /// at all it is false.
        /// </summary>
        public bool HasMissingShops
        {
            get
            {
                foreach (ShopDayTranStatusInfo shopDayInfo in this.ShopDays)
                {
                    if (shopDayInfo.TotalCount == 0)
                    { return true; }
                }
                return false;
            }
        }
        public Int32 TotalCount
        {
            get
            {
                Int32 result = 0;
                foreach (ShopDayTranStatusInfo shopDayInfo in this.ShopDays)
                {
                    result += shopDayInfo.TotalCount;
                }
                return result;
            }
        }
        public Int32 TotalPedingCount
        {
            get
            {
                Int32 result = 0;
                foreach (ShopDayTranStatusInfo shopDayInfo in this.ShopDays)
                {
                    result += shopDayInfo.PendingCount;
                }
                return result;
            }
        }
        public Int32 TotalPostedCount
        {
            get
            {
                Int32 result = 0;
                foreach (ShopDayTranStatusInfo shopDayInfo in this.ShopDays)
                {
                    result += shopDayInfo.PostedCount;
                }
                return result;
            }
        }
        public Icon Icon
        {
            get
            {
                // Checks run in order: today and later are always blank, and a day with no
                // transactions anywhere is Missing before shop gaps are looked at. Example: shop A
                // has 3 posted and shop B has none, so TotalCount is 3, HasMissingShops is true,
                // TotalPostedCount is 3, and the result is PartialMissing.
                if (TransactionDate >= DateTime.Today)
                {
                    return Obtaza.PrideLia.Resources.Icons.BlankIcon;
                }
                else if (TotalCount == 0)
                {
                    return Obtaza.PrideLia.Resources.Icons.RCDayStatus_Missing;
                }
                else if (HasMissingShops)
                {
                    // When the shops that reported have only pending rows, the day shows
                    // PendingMissing instead.
                    if (TotalPostedCount > 0)
                        return Obtaza.PrideLia.Resources.Icons.RCDayStatus_PartialMissing;
                    else
                        return Obtaza.PrideLia.Resources.Icons.RCDayStatus_PendingMissing;
                }
                else
                {
                    // Every shop has rows here; the last branch is taken only when neither sum is
                    // positive although TotalCount is not zero.
                    if (TotalPedingCount > 0 && TotalPostedCount > 0)
                        return Obtaza.PrideLia.Resources.Icons.RCDayStatus_Partial;
                    else if (TotalPedingCount > 0)
                        return Obtaza.PrideLia.Resources.Icons.RCDayStatus_Pending;
                    else if (TotalPostedCount > 0)
                        return Obtaza.PrideLia.Resources.Icons.RCDayStatus_Posted;
                    else
                        return Obtaza.PrideLia.Resources.Icons.Symbol_Stop;
                }
            }
        }
        public Image Image
        {
            // Converts the icon to a new bitmap on every read.
            get { return Icon.ToBitmap(); }
        }
        #endregion

        #region Constructor
        /// <summary>
        /// Builds one entry for each shop in ComponentManager.Shops, so shops without rows still
        /// appear with zero counts.
        /// </summary>
        public DayTranStatusInfo(DateTime day, DataTable dataSource, Int32 month)
        {
            _month = month;
            _transactionDate = day;
            _shopDays = new ShopDayTranStatusInfos();
            foreach (SysShop shop in Obtaza.PrideLia.ComponentManager.Shops)
            {
                ShopDayTranStatusInfo infoShopDay = new ShopDayTranStatusInfo(shop, day, month);
                DataView dv = new DataView(dataSource);
                // The filter reads like "ShopID=5 and TransactionDate='yyyy-MM-dd'", with the day
                // formatted in that pattern as a string.
                dv.RowFilter = String.Format("{0}={2} and {1}='{3}'", "ShopID", "TransactionDate", shop.ShopID, day.ToString("yyyy-MM-dd"));
                foreach (DataRowView row in dv)
                {
                    // Each Posted flag sets its count by assignment, so a second row with the same
                    // flag replaces the first value instead of adding to it.
                    if (Convert.ToBoolean(row["Posted"]))
                    {
                        infoShopDay.PostedCount = Convert.ToInt32(row["TranCount"]);
                    }
                    else
                    {
                        infoShopDay.PendingCount = Convert.ToInt32(row["TranCount"]);
                    }
                }
                _shopDays.Add(infoShopDay);
            }
        }
        #endregion

        #region Methods
        /// <summary>
        /// A null shop gives the whole-day image. A shop missing from this day leaves the blank
        /// image.
        /// </summary>
        public Image GetIcon(SysShop shop)
        {
            Image result = Obtaza.PrideLia.Resources.Icons.BlankIcon.ToBitmap();
            if (shop == null)
            {
                result = this.Image;
            }
            else
            {
                ShopDayTranStatusInfo day = ShopDays.Find(shop);
                if (day != null)
                {
                    result = day.Image;
                }
            }
            // Only past days of neighbouring months are grayed. A copy of the chosen image is
            // passed to MakeGrayscale3.
            if (!IsCurrentMonth && TransactionDate < DateTime.Today)
            {
                result = Icons.MakeGrayscale3(new Bitmap(result));
            }
            return result;
        }
        /// <summary>
        /// From today onward the result is empty. A null shop joins every shop's line with line
        /// breaks, and an unknown shop gives an empty string.
        /// </summary>
        public String GetDescription(SysShop shop)
        {
            if (TransactionDate >= DateTime.Today)
            {
                return String.Empty;
            }
            else if (shop == null)
            {
                StringBuilder tempText = new StringBuilder();
                foreach (ShopDayTranStatusInfo day in ShopDays)
                {
                    tempText.AppendLine(day.GetDescription());
                }
                return tempText.ToString();
            }
            else
            {
                ShopDayTranStatusInfo day = ShopDays.Find(shop);
                if (day == null)
                {
                    return String.Empty;
                }
                return day.GetDescription();
            }
        }
        #endregion
    }
    #endregion

    #region ShopDayTranStatusInfos
    public class ShopDayTranStatusInfos : List<ShopDayTranStatusInfo>
    {
        /// <summary>
        /// Matches by ShopID, not by reference, returns the first match, and returns null for a
        /// null shop or when nothing matches.
        /// </summary>
        public ShopDayTranStatusInfo Find(SysShop shop)
        {
            if (shop == null)
                return null;

            foreach (ShopDayTranStatusInfo day in this)
            {
                if (day.Shop.ShopID == shop.ShopID)
                {
                    return day;
                }
            }
            return null;
        }
    }
    #endregion

    #region ShopDayTranStatusInfo
    /// <summary>
    /// Pending and posted transaction counts of one shop on one day; the counts are set by
    /// DayTranStatusInfo after construction.
    /// </summary>
    public class ShopDayTranStatusInfo
    {
        #region Fields
        /// <summary>
        /// Each constant's value matches the name of the like-named property below.
        /// </summary>
        public const String FIELD_Shop = "Shop";
        public const String FIELD_TransactionDate = "TransactionDate";
        public const String FIELD_PendingCount = "PendingCount";
        public const String FIELD_PostedCount = "PostedCount";

        #endregion

        #region Properties
        private SysShop _shop;
        public SysShop Shop
        {
            get { return _shop; }
        }
        private Int32 _month;
        public Int32 Month
        {
            get { return _month; }
        }
        private DateTime _transactionDate;
        public DateTime TransactionDate
        {
            get { return _transactionDate; }
        }
        private Int32 _pendingCount;
        public Int32 PendingCount
        {
            get { return _pendingCount; }
            set { _pendingCount = value; }
        }
        private Int32 _postedCount;
        public Int32 PostedCount
        {
            get { return _postedCount; }
            set { _postedCount = value; }
        }
        public bool IsCurrentMonth
        {
            // Uses the same month-number comparison as DayTranStatusInfo.IsCurrentMonth, ignoring
            // the year.
            get { return TransactionDate.Month == _month; }
        }
        public Int32 TotalCount
        {
            get { return PendingCount + PostedCount; }
        }
        public Icon Icon
        {
            get
            {
                if (TransactionDate >= DateTime.Today)
                {
                    return Obtaza.PrideLia.Resources.Icons.BlankIcon;
                }
                else if (TotalCount == 0)
                {
                    return Obtaza.PrideLia.Resources.Icons.RCDayStatus_Missing;
                }
                else
                {
                    // Posted is tested before pending here, the reverse of the day-level icon;
                    // this gives the same result because only one of them is positive once
                    // both-positive is ruled out.
                    if (PendingCount > 0 && PostedCount > 0)
                        return Obtaza.PrideLia.Resources.Icons.RCDayStatus_Partial;
                    else if (PostedCount > 0)
                        return Obtaza.PrideLia.Resources.Icons.RCDayStatus_Posted;
                    else if (PendingCount > 0)
                        return Obtaza.PrideLia.Resources.Icons.RCDayStatus_Pending;
                    else
                        return Obtaza.PrideLia.Resources.Icons.Symbol_Stop;
                }
            }
        }
        public Image Image
        {
            get { return Icon.ToBitmap(); }
        }
        #endregion

        #region Constructor
        public ShopDayTranStatusInfo(SysShop shop, DateTime transactionDate, Int32 month)
        {
            _shop = shop;
            _transactionDate = transactionDate;
            _month = month;
        }
        #endregion

        #region Methods
        /// <summary>
        /// Pending takes priority: with 2 pending and 5 posted the text is "[code] name - 2 Pending
        /// Transaction(s)", and the posted count is not shown.
        /// </summary>
        public String GetDescription()
        {
            if (TransactionDate >= DateTime.Today)
            {
                return "Day is in the future!";
            }
            else
            {
                String toolTipFormat = "[{0}] {1} - {2} {3} Transaction(s)";
                if (PendingCount > 0)
                {
                    return String.Format(toolTipFormat, Shop.ShopCode, Shop.ShopName, PendingCount, "Pending");
                }
                else if (PostedCount > 0)
                {
                    return String.Format(toolTipFormat, Shop.ShopCode, Shop.ShopName, PostedCount, "Posted");
                }
                else
                {
                    return String.Format("[{0}] {1} - NO TRANSACTIONS!!!", Shop.ShopCode, Shop.ShopName);
                }
            }
        }
        #endregion

    }
    #endregion
}
