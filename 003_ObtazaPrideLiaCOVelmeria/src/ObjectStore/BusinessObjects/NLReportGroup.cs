/*
 * Business objects and collections for report groups, their items and each item's nominal code
 * ranges, forming a three-level tree under an NLReport. Child lists load from the database the
 * first time their property is read, and parents are fetched by ID on demand. Removed children
 * move to a deleted list rather than being dropped. The group and item IsDirty checks fold in
 * their own row, pending deletions and every child, so one check on a group covers its whole tree.
 * Update validates or fills defaults before the base save, and the collections mark new objects as
 * Added, which group Copy relies on.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.ComponentModel;
using System.Data;
using System.Data.OleDb;
using Obtaza.CodeBase;
using Obtaza.PrideLia.COVelmeria.PersistentObjects;

namespace Obtaza.PrideLia.COVelmeria.ObjectStore.BusinessObjects
{
    public class NLReportGroup : PersistentNLReportGroup
    {
        new public const string FIELD_GroupType = "GroupType";
        public const string FIELD_ReportGroupID = FIELD_REPORTGROUPID;
        public const string FIELD_ReportID = FIELD_REPORTID;
        public const string FIELD_SortIndex = FIELD_SORTINDEX;

        /// <summary>
        /// Caches for the parent report and the child lists. Each is filled on first read; Populate
        /// resets only the items cache.
        /// </summary>
        private NLReport _parentReport;
        private NLReportGroupItems _items;
        private NLReportGroupItems _deletedItems;

        public NLReport ParentReport
        {
            get
            {
                // Fetched by ReportID on first read and cached. A null fetch result is not cached,
                // so the next read queries again.
                if (_parentReport == null) _parentReport = NLReports.Fetch(ReportID);
                return _parentReport;
            }
            set
            {
                // Keeps ReportID in step with the assigned report, writing 0 when null is
                // assigned.
                _parentReport = value;
                if (_parentReport == null) ReportID = 0;
                else ReportID = value.ReportID;
            }
        }

        #region Child Properties and Methods
        /// <summary>
        /// Declared without override, so it is reached only through an NLReportGroup-typed
        /// reference, which is how NLReportGroups loops over its groups. True if the row itself
        /// changed, any item awaits deletion, or any item or one of its ranges changed.
        /// </summary>
        public bool IsDirty
        {
            get
            {
                if (base.IsDirty) { return true; }
                if (DeletedItems.Count > 0) { return true; }

                // Reaching this line loads the items from the database if they were never read, so
                // checking IsDirty can cost a query.
                if (Items.IsDirty) { return true; }

                return false;
            }
        }

        public NLReportGroupItems Items
        {
            get
            {
                // Loaded once by ReportGroupID; later reads return the same list until Populate
                // clears it.
                if (_items == null)
                {
                    _items = new NLReportGroupItems();
                    _items.LoadByGroupID(this.ReportGroupID);
                }

                return _items;
            }
        }

        public NLReportGroupItems DeletedItems
        {
            get
            {
                if (_deletedItems == null)
                {
                    _deletedItems = new NLReportGroupItems();
                }
                return _deletedItems;
            }
        }

        /// <summary>
        /// An item not in the list is ignored. A removed item moves to DeletedItems, so the group
        /// keeps track of it and IsDirty stays true.
        /// </summary>
        public void RemoveItem(NLReportGroupItem item)
        {
            if (Items.Contains(item))
            {
                DeletedItems.Add(item);
                Items.Remove(item);
            }
        }
        #endregion

        #region Enum Properties

        /// <summary>
        /// Stored as the integer GroupTypeID; the enum is a plain cast over it in both directions.
        /// </summary>
        public BSReportGroupType GroupType
        {
            get { return (BSReportGroupType)GroupTypeID; }
            set { GroupTypeID = Convert.ToInt32(value); }
        }

        #endregion

        /// <summary>
        /// Only a group whose RowState is Added may be filled from another; anything else throws
        /// before a field is copied. Scalar fields are copied, and each source item becomes a new
        /// item that copies itself and its ranges. IDs and ReportID are not copied.
        /// </summary>
        public void Copy(NLReportGroup reportGroup)
        {
            if (this.RowState != DataRowState.Added)
            {
                throw new Exception("Copy Report Group function is available only when saving a new report!");
            }

            this.AddSubTotal = reportGroup.AddSubTotal;
            this.GroupName = reportGroup.GroupName;
            this.IsGrandTotal = reportGroup.IsGrandTotal;
            this.SortIndex = reportGroup.SortIndex;
            this.GroupType = reportGroup.GroupType;

            // Reading reportGroup.Items loads the source's items from the database if they were
            // not loaded yet.
            foreach (NLReportGroupItem i in reportGroup.Items)
            {
                this.Items.AddNew().Copy(i);
            }
        }

        public void ValidateForUpdate()
        {
            // A blank login name is filled from the current Sage user instead of being rejected.
            if (String.IsNullOrEmpty(this.LoginName))
            {
                this.LoginName = SageL50Shell.Core.Component.SageApplication.SageUserName;
            }

            // A blank group name is the only case here that throws.
            if (String.IsNullOrEmpty(this.GroupName))
            {
                throw new Exception("Group Name cannot be blank!");
            }

            // A timestamp at or below MyDateTime.MinValue counts as unset and gets the current
            // time.
            if (this.RecordTimeStamp <= MyDateTime.MinValue)
            {
                this.RecordTimeStamp = DateTime.Now;
            }

            // A grand-total group is forced to IsGrandTotal true and AddSubTotal false, whatever
            // the caller set.
            if (this.GroupType == BSReportGroupType.GrandTotal)
            {
                this.IsGrandTotal = true;
                this.AddSubTotal = false;
            }
        }

        public override void Update()
        {
            // Validation runs first, so a blank group name throws and base.Update is never
            // reached.
            ValidateForUpdate();
            base.Update();
        }

        protected override void Populate(OleDbDataReader reader)
        {
            // Dropping the item cache makes the next Items read load the children of the newly
            // read row rather than the previous one.
            _items = null;
            base.Populate(reader);
        }
    }

    /// <summary>
    /// One line of a group: a named span of nominal codes with a cost or revenue type and an
    /// optional list of extra ranges.
    /// </summary>
    public class NLReportGroupItem : PersistentNLReportGroupItem
    {
        new public const string FIELD_ItemType = "ItemType";
        public const string FIELD_ItemTypeDisplay = "ItemTypeDisplay";
        public const string FIELD_HasRanges = "HasRanges";
        public const string FIELD_HasRangesIcon = "HasRangesIcon";
        public const string FIELD_ReportGroupID = FIELD_REPORTGROUPID;
        public const string FIELD_ReportGroupItemID = FIELD_REPORTGROUPITEMID;
        public const string FIELD_NominalCodeLow = FIELD_NOMINALCODELOW;
        public const string FIELD_NominalCodeHigh = FIELD_NOMINALCODEHIGH;
        public const string FIELD_SortIndex = FIELD_SORTINDEX;

        private NLReportGroup _parentGroup;
        private NLReportGroupItemRanges _ranges;
        private NLReportGroupItemRanges _deletedRanges;

        #region Child Properties and Methods

        /// <summary>
        /// Same hiding rule as the group: true if its own row changed, any range awaits deletion,
        /// or any loaded range changed.
        /// </summary>
        public bool IsDirty
        {
            get
            {
                if (base.IsDirty) { return true; }
                if (DeletedRanges.Count > 0) { return true; }

                if (Ranges.IsDirty) { return true; }

                return false;
            }
        }

        #endregion

        #region Enum Properties

        /// <summary>
        /// Stored as the integer ItemTypeID and cast to and from the enum.
        /// </summary>
        public ReportItemType ItemType
        {
            get { return (ReportItemType)ItemTypeID; }
            set { ItemTypeID = Convert.ToInt32(value); }
        }

        #endregion

        public NLReportGroup ParentGroup
        {
            get
            {
                if (_parentGroup == null) _parentGroup = NLReportGroups.Fetch(ReportGroupID);
                return _parentGroup;
            }
            set
            {
                _parentGroup = value;
                if (_parentGroup == null) ReportGroupID = 0;
                else ReportGroupID = value.ReportGroupID;
            }
        }

        /// <summary>
        /// Loaded once by ReportGroupItemID on first read and then reused.
        /// </summary>
        public NLReportGroupItemRanges Ranges
        {
            get
            {
                if (_ranges == null)
                {
                    _ranges = new NLReportGroupItemRanges();
                    _ranges.LoadByItemID(this.ReportGroupItemID);
                }

                return _ranges;
            }
        }

        public NLReportGroupItemRanges DeletedRanges
        {
            get
            {
                if (_deletedRanges == null)
                {
                    _deletedRanges = new NLReportGroupItemRanges();
                }
                return _deletedRanges;
            }
        }

        /// <summary>
        /// Reading this loads Ranges from the database if they were not loaded yet.
        /// </summary>
        public bool HasRanges
        {
            get { return Ranges.Count > 0; }
        }

        /// <summary>
        /// Picks the split icon when ranges exist and a blank icon otherwise; each read builds a
        /// new bitmap.
        /// </summary>
        public System.Drawing.Image HasRangesIcon
        {
            get
            {
                if (HasRanges) { return Resources.Icons.Splits.ToBitmap(); }
                return Resources.Icons.BlankIcon.ToBitmap();
            }
        }

        /// <summary>
        /// The label depends on the report type: a ProfitAndLoss report shows Cost or Revenue, any
        /// other report shows Liability or Asset. Without a parent report the raw enum name is
        /// shown, and without a parent group an empty string. Reading it may fetch both the group
        /// and the report.
        /// </summary>
        public string ItemTypeDisplay
        {
            get
            {
                if (ParentGroup == null) { return String.Empty; }

                if (ParentGroup.ParentReport == null) { return ItemType.ToString(); }

                if (ParentGroup.ParentReport.ReportType == ReportTypeEnum.ProfitAndLoss)
                {
                    if (ItemType == ReportItemType.CostLiabilities) { return "Cost"; }
                    else { return "Revenue"; }
                }
                else
                {
                    if (ItemType == ReportItemType.CostLiabilities) { return "Liability"; }
                    else { return "Asset"; }
                }
            }
            set
            {
                // The value is trimmed and lower-cased. "cost" and "liability" mean
                // CostLiabilities; anything else, such as " Asset " or "xyz", means RevenueAssets.
                // The value must not be null, since ToLower is called on it.
                if (value.ToLower().Trim() == "cost" || value.ToLower().Trim() == "liability") { ItemType = ReportItemType.CostLiabilities; }
                else { ItemType = ReportItemType.RevenueAssets; }
            }
        }

        /// <summary>
        /// Converts the low code to an int and falls back to -1 whenever the conversion throws. For
        /// example, "4000" gives 4000 and "40A0" gives -1.
        /// </summary>
        public int NominalCodeLowToInt
        {
            get
            {
                try
                {
                    return Convert.ToInt32(NominalCodeLow);
                }
                catch (Exception)
                {
                    return -1;
                }
            }
        }

        /// <summary>
        /// Same rule as the low code: the numeric value, or -1 when conversion throws.
        /// </summary>
        public int NominalCodeHighToInt
        {
            get
            {
                try
                {
                    return Convert.ToInt32(NominalCodeHigh);
                }
                catch (Exception)
                {
                    return -1;
                }
            }
        }

        /// <summary>
        /// A range not in the list is ignored. A removed range moves to DeletedRanges, so IsDirty
        /// stays true.
        /// </summary>
        public void RemoveRange(NLReportGroupItemRange range)
        {
            if (Ranges.Contains(range))
            {
                DeletedRanges.Add(range);
                Ranges.Remove(range);
            }
        }

        /// <summary>
        /// Copies name, type, both codes and sort index, then adds one new range per source range
        /// carrying only its low and high codes. Unlike the group Copy, this method makes no
        /// RowState check.
        /// </summary>
        public void Copy(NLReportGroupItem reportGroupItem)
        {
            this.ItemName = reportGroupItem.ItemName;
            this.ItemType = reportGroupItem.ItemType;
            this.NominalCodeHigh = reportGroupItem.NominalCodeHigh;
            this.NominalCodeLow = reportGroupItem.NominalCodeLow;
            this.SortIndex = reportGroupItem.SortIndex;

            // Reading reportGroupItem.Ranges loads the source's ranges from the database if
            // needed.
            foreach (NLReportGroupItemRange r in reportGroupItem.Ranges)
            {
                NLReportGroupItemRange range = this.Ranges.AddNew();

                range.NominalCodeLow = r.NominalCodeLow;
                range.NominalCodeHigh = r.NominalCodeHigh;
            }
        }

        public void ValidateForUpdate()
        {
            // A blank login name is filled from the current Sage user.
            if (String.IsNullOrEmpty(this.LoginName))
            {
                this.LoginName = SageL50Shell.Core.Component.SageApplication.SageUserName;
            }

            // A blank item name throws, which stops Update before the base save.
            if (String.IsNullOrEmpty(this.ItemName))
            {
                throw new Exception("Item Name cannot be blank!");
            }

            // A timestamp at or below MyDateTime.MinValue counts as unset and gets the current
            // time.
            if (this.RecordTimeStamp <= MyDateTime.MinValue)
            {
                this.RecordTimeStamp = DateTime.Now;
            }
        }

        public override void Update()
        {
            ValidateForUpdate();
            base.Update();
        }
    }

    public class NLReportGroupItemRange : PersistentNLReportGroupItemRange
    {
        public const string FIELD_ReportGroupItemID = FIELD_REPORTGROUPITEMID;
        public const string FIELD_ReportGroupItemRangeID = FIELD_REPORTGROUPITEMRANGEID;
        public const string FIELD_NominalCodeLow = FIELD_NOMINALCODELOW;
        public const string FIELD_NominalCodeHigh = FIELD_NOMINALCODEHIGH;

        private NLReportGroupItem _parentGroupItem;

        public NLReportGroupItem ParentGroupItem
        {
            get
            {
                // Fetched by ReportGroupItemID on first read and cached; the setter keeps that ID
                // in step, writing 0 for null.
                if (_parentGroupItem == null) _parentGroupItem = NLReportGroupItems.Fetch(ReportGroupItemID);
                return _parentGroupItem;
            }
            set
            {
                _parentGroupItem = value;
                if (_parentGroupItem == null) ReportGroupItemID = 0;
                else ReportGroupItemID = value.ReportGroupItemID;
            }
        }

        /// <summary>
        /// Convert.ToInt32 returns 0 for a null code. An empty, non-numeric or too-large code
        /// throws and gives -1.
        /// </summary>
        public int NominalCodeLowToInt
        {
            get
            {
                try
                {
                    return Convert.ToInt32(NominalCodeLow);
                }
                catch (Exception)
                {
                    return -1;
                }
            }
        }

        /// <summary>
        /// Same rule for the high code: null gives 0, and any conversion failure gives -1.
        /// </summary>
        public int NominalCodeHighToInt
        {
            get
            {
                try
                {
                    return Convert.ToInt32(NominalCodeHigh);
                }
                catch (Exception)
                {
                    return -1;
                }
            }
        }

        /// <summary>
        /// Empty bounds are saved as "00000" rather than blank, so both codes always hold a value
        /// when the base save runs.
        /// </summary>
        public override void  Update()
        {
            if (String.IsNullOrEmpty(this.NominalCodeLow))
            {
                this.NominalCodeLow = "00000";
            }
            if (String.IsNullOrEmpty(this.NominalCodeHigh))
            {
                this.NominalCodeHigh = "00000";
            }
 	        base.Update();
        }
    }

    public class NLReportGroupItemRanges : PersistentNLReportGroupItemRangeCollection<NLReportGroupItemRange>
    {
        public const string TABLE_NAME = NLReportGroupItemRange.TABLE_NAME;

        public NLReportGroupItemRanges()
            : base(SageL50Shell.Core.Component.DataServer)
        {

        }

        /// <summary>
        /// New ranges start in the Added row state.
        /// </summary>
        protected override object AddNewCore()
        {
            NLReportGroupItemRange aitem = (NLReportGroupItemRange)base.AddNewCore();
            aitem.RowState = DataRowState.Added;
            return aitem;
        }

        /// <summary>
        /// Ranges have no children, so this simply asks each range's own row state.
        /// </summary>
        public bool IsDirty
        {
            get
            {
                foreach (NLReportGroupItemRange i in this)
                {
                    if (i.IsDirty) { return true; }
                }

                return false;
            }
        }

        /// <summary>
        /// Ranges of one item, ordered by low code. The ID is an int, so the formatted SQL carries
        /// only digits.
        /// </summary>
        public bool LoadByItemID(int reportGroupItemID)
        {
            string sqlString = "select * from {0} where {1}={2} order by {3}";
            sqlString = String.Format(sqlString, NLReportGroupItemRanges.TABLE_NAME, NLReportGroupItemRange.FIELD_ReportGroupItemID,
                                               reportGroupItemID, NLReportGroupItemRange.FIELD_NominalCodeLow);
            return this.Load(this.PrepareTextCommand(sqlString));
        }

        /// <summary>
        /// Returns every range under report reportID whose low code is at or below nominalCode and
        /// whose high code is at or above it, found by joining report, group, item and range on
        /// their IDs. For example, report 7 and code 4010 pick a range 4000–4999 of any item in any
        /// group of report 7.
        /// </summary>
        public bool LoadByNominalCode(int reportID, int nominalCode)
        {
            StringBuilder sql = new StringBuilder();
            sql.AppendLine(String.Format("select	d.*"));
            sql.AppendLine(String.Format("from	{0} a, {1} b, {2} c, {3} d", NLReports.TABLE_NAME, NLReportGroups.TABLE_NAME, NLReportGroupItems.TABLE_NAME,
                                         NLReportGroupItemRanges.TABLE_NAME));
            sql.AppendLine(String.Format("where	a.{0} = b.{1}", NLReport.FIELD_ReportID, NLReportGroup.FIELD_ReportID));
            sql.AppendLine(String.Format("and	b.{0} = c.{1}", NLReportGroup.FIELD_ReportGroupID, NLReportGroupItem.FIELD_ReportGroupID));
            sql.AppendLine(String.Format("and	c.{0} = d.{1}", NLReportGroupItem.FIELD_ReportGroupItemID, NLReportGroupItemRange.FIELD_ReportGroupItemID));
            sql.AppendLine(String.Format("and	a.{0} = {1}", NLReport.FIELD_ReportID, reportID));
            sql.AppendLine(String.Format("and 	d.{0} <= '{1}'", NLReportGroupItemRange.FIELD_NominalCodeLow, nominalCode));
            sql.AppendLine(String.Format("and	d.{0} >= '{1}'", NLReportGroupItemRange.FIELD_NominalCodeHigh, nominalCode));

            return this.Load(this.PrepareTextCommand(sql.ToString()));
        }
    }

    public class NLReportGroupItems : PersistentNLReportGroupItemCollection<NLReportGroupItem>
    {
        public const string TABLE_NAME = NLReportGroupItem.TABLE_NAME;

        public NLReportGroupItems() : base(SageL50Shell.Core.Component.DataServer) {}

        /// <summary>
        /// New items start as Added, with ItemType set to CostLiabilities.
        /// </summary>
        protected override object AddNewCore()
        {
            NLReportGroupItem aitem = (NLReportGroupItem)base.AddNewCore();
            aitem.RowState = DataRowState.Added;
            aitem.ItemType = ReportItemType.CostLiabilities;
            return aitem;
        }

        public bool IsDirty
        {
            get
            {
                foreach (NLReportGroupItem i in this)
                {
                    if (i.IsDirty) { return true; }
                }

                return false;
            }
        }

        /// <summary>
        /// Items of one group, ordered by SortIndex.
        /// </summary>
        public bool LoadByGroupID(int groupID)
        {
            string sqlString = "select * from {0} where {1}={2} order by {3}";
            sqlString = String.Format(sqlString, NLReportGroupItems.TABLE_NAME, NLReportGroupItem.FIELD_ReportGroupID,
                                               groupID.ToString(), NLReportGroupItem.FIELD_SortIndex);
            return this.Load(this.PrepareTextCommand(sqlString));
        }

        /// <summary>
        /// The same lookup one level up: items under the report whose own low–high span encloses
        /// the code.
        /// </summary>
        public bool LoadByNominalCode(int reportID, int nominalCode)
        {
            StringBuilder sql = new StringBuilder();
            sql.AppendLine(String.Format("select	c.*"));
            sql.AppendLine(String.Format("from	{0} a, {1} b, {2} c", NLReports.TABLE_NAME, NLReportGroups.TABLE_NAME, NLReportGroupItems.TABLE_NAME));
            sql.AppendLine(String.Format("where	a.{0} = b.{1}", NLReport.FIELD_ReportID, NLReportGroup.FIELD_ReportID));
            sql.AppendLine(String.Format("and	b.{0} = c.{1}", NLReportGroup.FIELD_ReportGroupID, NLReportGroupItem.FIELD_ReportGroupID));
            sql.AppendLine(String.Format("and	a.{0} = {1}", NLReport.FIELD_ReportID, reportID));
            sql.AppendLine(String.Format("and 	c.{0} <= '{1}'", NLReportGroupItem.FIELD_NominalCodeLow, nominalCode));
            sql.AppendLine(String.Format("and	c.{0} >= '{1}'", NLReportGroupItem.FIELD_NominalCodeHigh, nominalCode));

            return this.Load(this.PrepareTextCommand(sql.ToString()));
        }

        /// <summary>
        /// Loads by the given ID and returns the first object, or null when Load reports no match.
        /// </summary>
        public static NLReportGroupItem Fetch(int reportGroupItemID)
        {
            NLReportGroupItems items = new NLReportGroupItems();

            if (items.Load(reportGroupItemID)) { return items.First; }
            else { return null; }
        }

        /// <summary>
        /// True as soon as one item has the type; false for an empty collection.
        /// </summary>
        public bool HasType(ReportItemType type)
        {
            foreach (NLReportGroupItem i in this)
            {
                if (i.ItemType == type) { return true; }
            }
            return false;
        }
    }

    public class NLReportGroups : PersistentNLReportGroupCollection<NLReportGroup>
    {
        public const string TABLE_NAME = NLReportGroup.TABLE_NAME;

        public NLReportGroups() : base(SageL50Shell.Core.Component.DataServer) {}

        protected override object AddNewCore()
        {
            NLReportGroup group = (NLReportGroup)base.AddNewCore();
            group.RowState = DataRowState.Added;
            return group;
        }

        public bool IsDirty
        {
            get
            {
                foreach (NLReportGroup i in this)
                {
                    if (i.IsDirty) { return true; }
                }
                
                return false;
            }
        }

        /// <summary>
        /// Exact, case-sensitive match on GroupName. The first match wins, and null means none
        /// matched.
        /// </summary>
        public NLReportGroup GetFromCollection(string groupName)
        {
            foreach (NLReportGroup g in this)
            {
                if (g.GroupName == groupName) { return g; }
            }
            return null;
        }

        /// <summary>
        /// Groups of one report, ordered by SortIndex.
        /// </summary>
        public bool LoadByReportID(int reportID)
        {
            string sqlString = "select * from {0} where {1}={2} order by {3}";
            sqlString = String.Format(sqlString, NLReportGroups.TABLE_NAME, NLReportGroup.FIELD_ReportID, reportID.ToString(), NLReportGroup.FIELD_SortIndex);
            return this.Load(this.PrepareTextCommand(sqlString));
        }

        /// <summary>
        /// Deletes a group and everything under it directly in the database, children first. Unlike
        /// NLReports.DeleteFull, it begins no transaction of its own.
        /// </summary>
        public void DeleteFull(int reportGroupID)
        {
            try
            {
                string sqlStringA = "delete from {0} where {1}={2}";
                // Joins items to ranges on item ID and deletes the range rows of every item whose
                // ReportGroupID matches.
                string sqlStringB = "delete b.* from {0} a, {1} b where	a.{2} = b.{3} and a.{4} = {5}";
                sqlStringB = String.Format(sqlStringB, NLReportGroupItems.TABLE_NAME, NLReportGroupItemRanges.TABLE_NAME, 
                    NLReportGroupItem.FIELD_ReportGroupItemID, NLReportGroupItemRange.FIELD_ReportGroupItemID, 
                    NLReportGroupItem.FIELD_ReportGroupID, reportGroupID);
                
                OleDbCommand cmdA = (OleDbCommand)this.PrepareTextCommand(sqlStringB);
                OleDbCommand cmdB = (OleDbCommand)this.PrepareTextCommand(String.Format(sqlStringA, NLReportGroupItems.TABLE_NAME,NLReportGroupItem.FIELD_ReportGroupID, reportGroupID));
                OleDbCommand cmdC = (OleDbCommand)this.PrepareTextCommand(String.Format(sqlStringA, NLReportGroups.TABLE_NAME, NLReportGroup.FIELD_ReportGroupID, reportGroupID));

                // Ranges must go first because their delete finds rows by joining through the
                // items table; once the items are gone, those ranges can no longer be reached by
                // this query.
                cmdA.ExecuteNonQuery();
                cmdB.ExecuteNonQuery();
                cmdC.ExecuteNonQuery();

            }
            catch (Exception) { throw; }
        }

        public static NLReportGroup Fetch(int nlReportGroupID)
        {
            NLReportGroups reports = new NLReportGroups();
            if (reports.Load(nlReportGroupID)) { return reports.First; }
            else { return null; }
        }
    }
}
