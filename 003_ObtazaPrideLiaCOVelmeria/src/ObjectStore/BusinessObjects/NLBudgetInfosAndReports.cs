/*
 * Holds budget rows and report layouts stored in OleDb tables through persistent base classes.
 * NLBudgetInfos loads budget rows by budget type, by a period cut-off or by key, then filters them
 * in memory against a report group item's nominal code ranges and a column's period span and year.
 * NLReport loads its groups and columns lazily and keeps removed ones in deleted lists. Its Update
 * writes the whole tree in one transaction, parents before children, so each child can take its
 * parent's new ID. A report can be saved to and loaded from an XML tree of the same shape.
 * NLReportColumn turns its period type and number into a span of periods and a header text, and
 * NLReportColumns loads the columns in SortIndex order.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Obtaza.CodeBase;
using System.Data;
using System.Data.OleDb;
using Obtaza.Data.Core;
using SageL50Shell.Core;

namespace Obtaza.PrideLia.COVelmeria.ObjectStore.BusinessObjects
{
    using Component = SageL50Shell.Core.Component;

    /// <summary>
    /// Collection of budget rows that Filter and Filter_OverCutOff narrow down in memory after one
    /// of the Load methods has filled it from the database.
    /// </summary>
    public class NLBudgetInfos : Obtaza.PrideLia.COVelmeria.PersistentObjects.PersistentNLBudgetInfoCollection<NLBudgetInfo>
    {
        /// <summary>
        /// Binds the collection to the shared Component.DataServer connection and sorts by Name.
        /// Filter and Filter_OverCutOff use this constructor for their results, even when the
        /// source collection was built on another connection.
        /// </summary>
        public NLBudgetInfos()
            : base(Component.DataServer)
        {
            this.OrderBy = "Name";
        }
        /// <summary>
        /// Same sort order as the default constructor, but runs on the connection passed in.
        /// </summary>
        public NLBudgetInfos(Obtaza.Data.Core.OleDbServerConnection connection)
            : base(connection)
        {
            this.OrderBy = "Name";
        }
        protected override object AddNewCore()
        {
            // Marks every new row as Added, so the persistence layer treats it as a new row to
            // insert.
            NLBudgetInfo result = (NLBudgetInfo) base.AddNewCore();
            result.RowState = DataRowState.Added;
            return result;
        }

        /// <summary>
        /// Returns a new collection holding the rows that match the department exactly, fall within
        /// the group item's nominal ranges, and fall within the column's span of periods. For
        /// example, a Quarter column with PeriodNo 2 spans periods 4 to 6. The year is chosen from
        /// the column's year type and from whether a department was given. The rows are added to
        /// the new collection, not copied, and the source collection is left unchanged.
        /// </summary>
        public NLBudgetInfos Filter(NLReportGroupItem reportGroupItem, NLReportColumn reportColumn, string department)
        {
            NLBudgetInfos results = new NLBudgetInfos();
            foreach (NLBudgetInfo nri in this)
            {
                // The department test is a plain string equality, so a null department matches
                // only rows whose Department is null, and never rows holding an empty string.
                if (nri.Department == department && FilterNominal(nri.NominalCode, reportGroupItem) && nri.Period >= reportColumn.PeriodMonthStart && nri.Period <= reportColumn.PeriodMonthEnd)
                {
                    // For a Current column, only rows of the current financial year are kept,
                    // whatever the department.
                    if (reportColumn.ValueYearType == ValueYearEnum.Current)
                    {
                        if (nri.Year == SageService.FinancialYear)
                            results.Add(nri);
                    }
                    else
                    {
                        //without a department the current year is used,
                        //otherwise the previous year
                        if (string.IsNullOrEmpty(department))
                        {
                            if (nri.Year == SageService.FinancialYear)
                                results.Add(nri);
                        }
                        else
                        {
                            if (nri.Year == SageService.FinancialYear - 1)
                                results.Add(nri);
                        }
                    }
                }
            }
            return results;
        }

        /// <summary>
        /// Checks the group item's own low to high range first. Each extra range in Ranges is tried
        /// only when that check fails, and the method stops at the first match. It returns false
        /// when neither the item's range nor any of its ranges holds the code.
        /// </summary>
        private bool FilterNominal(int nominal, NLReportGroupItem reportGroupItem)
        {
            //check if the single nominal falls within the parent group item
            if (FilterNominal(nominal, reportGroupItem.NominalCodeLowToInt, reportGroupItem.NominalCodeHighToInt))
                return true;
            
            //if not, check the ranges collection
            foreach (NLReportGroupItemRange nrgir in reportGroupItem.Ranges)
            {
                if (FilterNominal(nominal, nrgir.NominalCodeLowToInt, nrgir.NominalCodeHighToInt))
                    return true;
            }

            //if here, nothing was found
            return false;
        }

        /// <summary>
        /// The range check is inclusive at both ends. Codes are compared as text padded to four
        /// digits. For example, 45 becomes "0045", which sorts after "0010" and before "0100", so
        /// 45 lies within 10 to 100.
        /// </summary>
        private bool FilterNominal(int nominal, int nomianlLow, int nominalHigh)
        {
            int iLow = string.Compare(nominal.ToString("0000"), nomianlLow.ToString("0000"));
            int iHigh = string.Compare(nominal.ToString("0000"), nominalHigh.ToString("0000"));
            return (iLow >= 0 && iHigh <= 0);
        }

        /// <summary>
        /// Unlike Filter, this ignores the column's periods and years. It selects only on an exact
        /// department match and the group item's nominal ranges, and it checks the item's own range
        /// before its Ranges.
        /// </summary>
        public NLBudgetInfos Filter_OverCutOff(NLReportGroupItem reportGroupItem, NLReportColumn reportColumn, string department)
        {
            NLBudgetInfos results = new NLBudgetInfos();
            foreach (NLBudgetInfo nri in this)
            {
                if (nri.Department == department)
                {
                    //a simple check would suffice since we are looking at the last 2 year's worth of data
                    //ignore the calendar in this case
                    int iLow = string.Compare(nri.NominalCode.ToString("0000"), reportGroupItem.NominalCodeLowToInt.ToString("0000"));
                    int iHigh = string.Compare(nri.NominalCode.ToString("0000"), reportGroupItem.NominalCodeHighToInt.ToString("0000"));
                    // When the item's own range holds the code, the row is added at once and the
                    // Ranges are not checked.
                    if (iLow >= 0 && iHigh <= 0)
                        results.Add(nri);
                    else
                    {
                        //may need to test the ranges as well!
                        foreach (NLReportGroupItemRange nrgir in reportGroupItem.Ranges)
                        {
                            // Each range whose bounds hold the code adds the row once, so a row
                            // that falls in several ranges is added once for each of those ranges.
                            iLow = string.Compare(nri.NominalCode.ToString("0000"), nrgir.NominalCodeLowToInt.ToString("0000"));
                            iHigh = string.Compare(nri.NominalCode.ToString("0000"), nrgir.NominalCodeHighToInt.ToString("0000"));
                            if (iLow >= 0 && iHigh <= 0)
                                results.Add(nri);
                        }
                    }
                }
            }
            return results;
        }

        /// <summary>
        /// Deletes every stored row of the budget type, whatever its year, because a fromYear of 0
        /// adds no year condition.
        /// </summary>
        public void ClearTable(int budgetType)
        {
            ClearTable(budgetType, 0);
        }
        /// <summary>
        /// Deletes the stored rows of the budget type, and only those with Year at or above
        /// fromYear when fromYear is above zero. It then empties the collection in memory so it
        /// matches the table. The delete runs at once on the collection's connection.
        /// </summary>
        public void ClearTable(int budgetType, int fromYear)
        {
            string sql = "delete from {0} where {1}={2}";
            sql = string.Format(sql, "[NLBudgetInfo]", "BudgetTypeID", budgetType.ToString());
            if (fromYear > 0)
                sql = string.Format("{0} and {1}>={2}", sql, "Year", fromYear);
            ((OleDbCommand)this.PrepareTextCommand(sql)).ExecuteNonQuery();
            this.Clear();
        }

        /// <summary>
        /// Loads every row of the budget type. For the EvdeVias MRI report it keeps only rows up to
        /// and including the end of the criteria's start period.
        /// </summary>
        public bool LoadByBudgetType(int budgetType, ReportCriteria criteria)
        {
            // Without criteria, or for any report other than the EvdeVias MRI report, every row of
            // the budget type is loaded.
            string sql = string.Format("select * from {0} where {1}={2}", "[NLBudgetInfo]", "BudgetTypeID", budgetType.ToString());
            //if you are an mc and if it is not for full year
            if (criteria != null && criteria.IsEvdeViasMRIReport)
            {
                //if calendar, then the end date of the period is where we need to start
                //if norhtern, then the end of the year also
                DateTime dateLimit = SageService.Periods.GetPeriod(criteria.StartPeriod).PeriodEndDate;
                // A financial year that starts in month 1 is filtered on YearPeriod against a
                // six-digit number made of the year followed by the two-digit month. Any other
                // start month is filtered on TranDate, written as a #yyyy-MM-dd# date literal.
                if (SageService.FinancialYearMonthStart == 1)
                {
                    //calendar
                    sql = string.Format("{0} and {1} <= {2}", sql, "YearPeriod", dateLimit.ToString("yyyy") + dateLimit.ToString("MM"));
                }
                else
                {
                    //northern
                    sql = string.Format("{0} and {1} <= #{2}#", sql, "TranDate", dateLimit.ToString("yyyy-MM-dd"));
                }

            }            
            // Returns the result of the base Load for the query built above.
            return Load(PrepareTextCommand(sql));
        }
        /// <summary>
        /// Loads the rows of the budget type that lie after the cut-off, mirroring LoadByBudgetType
        /// with a strict greater-than. Read together, the two methods split the rows at the end of
        /// the criteria's start period, and no row appears in both.
        /// </summary>
        public bool LoadByBudgetType_OverCutOff(int budgetType, ReportCriteria criteria)
        {
            string sql = string.Format("select * from {0} where {1}={2}", "[NLBudgetInfo]", "BudgetTypeID", budgetType.ToString());
            //if you are an mc and if it is not for full year
            if (criteria != null && criteria.IsEvdeViasMRIReport)
            {
                //if calendar, then the end date of the period is where we need to start
                //if norhtern, then the end of the year also
                DateTime dateLimit = SageService.Periods.GetPeriod(criteria.StartPeriod).PeriodEndDate;
                if (SageService.FinancialYearMonthStart == 1)
                {
                    //calendar
                    sql = string.Format("{0} and {1} > {2}", sql, "YearPeriod", dateLimit.ToString("yyyy") + dateLimit.ToString("MM"));
                }
                else
                {
                    //northern
                    sql = string.Format("{0} and {1} > #{2}#", sql, "TranDate", dateLimit.ToString("yyyy-MM-dd"));
                }
                // Only the EvdeVias MRI report loads anything here.
                return Load(PrepareTextCommand(sql));
            }
            // For null criteria or any other report it returns false without running a query, and
            // the collection is left as it was.
            return false;
        }
        /// <summary>
        /// Finds the rows for one nominal code and department in the period and year taken from the
        /// date. The date's calendar month is used as the Period value, and the department number
        /// is compared as quoted text.
        /// </summary>
        public bool Load(int nominalCode, int department, DateTime date)
        {
            string sql = "select * from {0} where {1}={2} and {3}={4} and {5}={6} and {7}='{8}'";
            sql = string.Format(sql, "[NLBudgetInfo]", "Period", date.Month, "Year", date.Year, "NominalCode", nominalCode, "Department", department);
            return Load(PrepareTextCommand(sql.ToString()));
        }

        public static int CountRecords()
        {
            // Counts every row in the table, whatever the budget type.
            return ComponentManager.ExecuteScalarAsInt(ComponentManager.PrepareSPCommand(string.Format("select count(*) from {0}", "[NLBudgetInfo]")));
        }
        public static DateTime GetLastRefreshDate()
        {
            // Returns the earliest SyncDate over all rows, so a single row that has not been
            // refreshed recently sets the result.
            return ComponentManager.ExecuteScalarAsDateTime(ComponentManager.PrepareSPCommand(string.Format("select min({1}) from {0}", "[NLBudgetInfo]", "SyncDate")));
        }
        public static int GetLatestYear(int budgetType)
        {
            // Returns the highest Year stored for the budget type, converted to an int by
            // ExecuteScalarAsInt.
            return ComponentManager.ExecuteScalarAsInt(ComponentManager.PrepareSPCommand(string.Format("select max({1}) from {0} where {2}={3}", "[NLBudgetInfo]", "Year", "BudgetTypeID", budgetType)));
        }
    }

    /// <summary>
    /// A report definition with lazily loaded groups and columns. Removals wait in deleted lists
    /// until Update writes them. Update, RemoveGroup, RemoveColumn and Populate must be used
    /// together so that the cached lists and the database stay in step.
    /// </summary>
    public class NLReport : Obtaza.PrideLia.COVelmeria.PersistentObjects.PersistentNLReport
    {
        /// <summary>
        /// Public aliases for the field name constants of the base class.
        /// </summary>
        public const string FIELD_ReportID = FIELD_REPORTID;
        public const string FIELD_Name = FIELD_NAME;
        public const string FIELD_ReportTypeID = FIELD_REPORTTYPEID;
        public const string FIELD_PLReportID = FIELD_PLREPORTID;
        public const string FIELD_IsMcStandard = FIELD_ISMCSTANDARD;

        /// <summary>
        /// Each cache stays null until its property is first read. Populate resets all of them so
        /// that reloading the record drops stale children.
        /// </summary>
        private NLReportGroups _groups;
        private NLReportGroups _deletedGroups;
        private NLReportColumns _columns;
        private NLReportColumns _deletedColumns;
        private NLReport _linkedPLReport;

        /// <summary>
        /// Reads Columns and Groups, so checking dirtiness on an unloaded report loads both from
        /// the database. A pending deletion alone makes the report dirty even when nothing else has
        /// changed.
        /// </summary>
        public bool IsDirty
        {
            get
            {
                if (base.IsDirty)
                    return true;
                if (DeletedColumns.Count > 0)
                    return true;
                if (DeletedGroups.Count > 0)
                    return true;
                if (Columns.IsDirty)
                    return true;
                if (Groups.IsDirty)
                    return true;
                return false;
            }
        }
        /// <summary>
        /// A column with PeriodNo 0 has no fixed period and is filled in later by
        /// SetColumnsDynamicPeriods. A report with no columns is not dynamic.
        /// </summary>
        public bool IsDynamicReport
        {
            get
            {
                foreach (NLReportColumn nrc in Columns)
                {
                    if (nrc.PeriodNo == 0)
                        return true;
                }
                return false;
            }
        }

        /// <summary>
        /// Loads the groups for the current ReportID on first access and then reuses that
        /// collection until Populate clears it.
        /// </summary>
        public NLReportGroups Groups
        {
            get
            {
                if (_groups == null)
                {
                    _groups = new NLReportGroups();
                    _groups.LoadByReportID(this.ReportID);
                }
                return _groups;
            }
        }
        /// <summary>
        /// Holds groups removed through RemoveGroup. Update deletes them from the database and
        /// clears this list only after the commit.
        /// </summary>
        public NLReportGroups DeletedGroups
        {
            get
            {
                if (_deletedGroups == null)
                {
                    _deletedGroups = new NLReportGroups();
                }
                return _deletedGroups;
            }
        }
        /// <summary>
        /// Loads the columns for the current ReportID in SortIndex order on first access.
        /// </summary>
        public NLReportColumns Columns
        {
            get
            {
                if (_columns == null)
                {
                    _columns = new NLReportColumns();
                    _columns.LoadByReportID(this.ReportID);
                }
                return _columns;
            }
        }
        /// <summary>
        /// Holds columns removed through RemoveColumn until Update deletes them.
        /// </summary>
        public NLReportColumns DeletedColumns
        {
            get
            {
                if (_deletedColumns == null)
                {
                    _deletedColumns = new NLReportColumns();
                }
                return _deletedColumns;
            }
        }
        /// <summary>
        /// Exposes ReportTypeID as the enum, casting in both directions with no range check.
        /// </summary>
        public ReportTypeEnum ReportType
        {
            get
            {
                return (ReportTypeEnum)this.ReportTypeID;
            }
            set
            {
                this.ReportTypeID = Convert.ToInt32(value);
            }
        }
        /// <summary>
        /// A profit and loss report never has a linked report and always gets null. For any other
        /// type, the report named by PLReportID is fetched once and cached until Populate runs.
        /// </summary>
        public NLReport LinkedPLReport
        {
            get
            {
                if (ReportType == ReportTypeEnum.ProfitAndLoss)
                    return null;
                if (_linkedPLReport == null)
                    _linkedPLReport = NLReports.Fetch(this.PLReportID);
                return _linkedPLReport;
            }
        }

        /// <summary>
        /// Called at the start of Update, before any database work, so a failure here leaves the
        /// database untouched. Apostrophes are stripped before the blank check, so a name made only
        /// of apostrophes becomes empty and is rejected.
        /// </summary>
        public void ValidateForUpdate()
        {
            //validate report name - no ' is allowed by the KPI Viewer!
            this.Name = this.Name.Replace("'", "");
            if (string.IsNullOrEmpty(LoginName))
                LoginName = Component.SageApplication.SageUserName;
            if (string.IsNullOrEmpty(this.Name))
                throw new Exception(NLReports.Resources.msg_NameCannotBeLeftBlank);
            // A missing timestamp is filled with the current time.
            if (RecordTimeStamp <= MyDateTime.MinValue)
                RecordTimeStamp = DateTime.Now;
            // Every pair of distinct columns is compared, ignoring case and outer spaces. For
            // example, "Actual" and " actual " count as duplicates and raise an exception.
            foreach (NLReportColumn nrc1 in Columns)
            {
                foreach (NLReportColumn nrc2 in Columns)
                {
                    if (nrc2 != nrc1 && nrc1.Title.Trim().ToLower() == nrc2.Title.Trim().ToLower())
                        throw new Exception(string.Format("Report Column Titles must be unique within the report!{0}{0}Column Title: [{1} appears at least twice on the column collection", Environment.NewLine, nrc1.Title));
                }
            }
        }
        /// <summary>
        /// Everything runs in one transaction. The deleted lists are cleared only after the commit,
        /// so after a rollback they still hold their objects and a retry deletes them again; the
        /// objects written take back their row states, so a retry writes them again too.
        /// </summary>
        public override void Update()
        {
            // Validation runs outside the try, so a validation error needs no rollback.
            ValidateForUpdate();
            // Records the row state of each object before it is written. If any step fails,
            // Restore puts those states back.
            OleDbRowStates states = new OleDbRowStates();
            try
            {
                Component.DataServer.BeginTransaction();
                states.Keep(this);
                // The report is written first so that ReportID is set before the groups and
                // columns copy it.
                base.Update();
                //delete the full flagged groups
                foreach (NLReportGroup nrg in DeletedGroups)
                {
                    // Each deleted group is removed by its ReportGroupID through DeleteFull.
                    NLReportGroups items = new NLReportGroups();
                    items.DeleteFull(nrg.ReportGroupID);
                }                
                //loop on report groups
                foreach (NLReportGroup nrg in Groups)
                {
                    //update the group
                    states.Keep(nrg);
                    // Each group takes the report's ID and is written before its items, so the
                    // items can then copy its ReportGroupID.
                    nrg.ReportID = this.ReportID;
                    nrg.Update();
                    //deleted items for this group
                    //delete the status that were flagged since
                    //the save will not know of the items any more!
                    foreach (NLReportGroupItem nrgi in nrg.DeletedItems)
                    {
                        NLReportGroupItems items = new NLReportGroupItems();
                        // Items removed from this group are deleted one by one using their own
                        // IDs.
                        items.Delete(nrgi.ReportGroupItemID);
                    }
                    //group items
                    foreach (NLReportGroupItem nrgi in nrg.Items)
                    {
                        //deleted ranges for this nrgi
                        //delete the status that were flagged since
                        //the save will not know of the items any more!
                        foreach (NLReportGroupItemRange nrgir in nrgi.DeletedRanges)
                        {
                            NLReportGroupItemRanges ranges = new NLReportGroupItemRanges();
                            // Ranges removed from the item are deleted before the item itself is
                            // written.
                            ranges.Delete(nrgir.ReportGroupItemRangeID);
                        }
                        states.Keep(nrgi);
                        // The item gets the group's ID, and the item is written before its ranges
                        // so that they can copy its ReportGroupItemID.
                        nrgi.ReportGroupID = nrg.ReportGroupID;
                        nrgi.Update();
                        foreach (NLReportGroupItemRange nrgir in nrgi.Ranges)
                        {
                            states.Keep(nrgir);
                            nrgir.ReportGroupItemID = nrgi.ReportGroupItemID;
                            nrgir.Update();
                        }
                    }
                }
                //delete the columns that were flagged
                foreach (NLReportColumn nrc in DeletedColumns)
                {
                    // Deleted columns are removed before the remaining columns are saved.
                    NLReportColumns items = new NLReportColumns();
                    items.Delete(nrc.ReportColumnID);
                }
                //save the columns for this group
                foreach (NLReportColumn nrc in Columns)
                {
                    states.Keep(nrc);
                    // Each column is written under the report's ID.
                    nrc.ReportID = this.ReportID;
                    nrc.Update();
                }
                // A balance sheet report saved with no columns gets two default columns inside the
                // same transaction. Actual (SortIndex 10) covers the current year's period to
                // date, and YTD (SortIndex 20) covers all periods to date, and both use PeriodNo
                // 1.
                if (ReportType == ReportTypeEnum.BalanceSheet)
                {
                    if (Columns.Count == 0)
                    {
                        NLReportColumn nrc;
                        nrc = Columns.AddNew();
                        nrc.ReportID = this.ReportID;
                        nrc.PeriodNo = 1;
                        nrc.PeriodType = PeriodTypeEnumX.PeriodToDateYear;
                        nrc.SortIndex = 10;
                        nrc.Title = "Actual";
                        nrc.ValueType = ValueTypeEnum.Actual;
                        nrc.ValueYearType = ValueYearEnum.Current;
                        states.Keep(nrc);
                        nrc.Update();

                        nrc = Columns.AddNew();
                        nrc.ReportID = this.ReportID;
                        nrc.PeriodNo = 1;
                        nrc.PeriodType = PeriodTypeEnumX.PeriodToDateYear;
                        nrc.SortIndex = 20;
                        nrc.Title = "YTD";
                        nrc.ValueType = ValueTypeEnum.Actual;
                        nrc.ValueYearType = ValueYearEnum.AllPeriodsToDate;
                        states.Keep(nrc);
                        nrc.Update();
                    }
                }
                // The deleted lists are emptied only after this commit succeeds.
                Component.DataServer.Commit();
                //commit the changes to the object by clearing the deleted lists
                foreach (NLReportGroup nrg in Groups)
                {
                    nrg.DeletedItems.Clear();
                    foreach (NLReportGroupItem nrgi in nrg.Items)
                    {
                        nrgi.DeletedRanges.Clear();
                    }
                }
                DeletedGroups.Clear();
                DeletedColumns.Clear();
            }
            catch (Exception)
            {
                // The transaction is rolled back first, then the recorded row states are restored,
                // and the original exception is rethrown.
                Component.DataServer.Rollback();
                states.Restore();
                throw;
            }
        }
        /// <summary>
        /// Removal happens only in memory. The group moves to DeletedGroups, and it is deleted from
        /// the database at the next Update. A group that is not in Groups is ignored.
        /// </summary>
        public void RemoveGroup(NLReportGroup group)
        {
            if (Groups.Contains(group))
            {
                DeletedGroups.Add(group);
                Groups.Remove(group);
            }
        }
        /// <summary>
        /// Moves a column that is present into DeletedColumns for the next Update, and ignores any
        /// other column.
        /// </summary>
        public void RemoveColumn(NLReportColumn column)
        {
            if (Columns.Contains(column))
            {
                DeletedColumns.Add(column);
                Columns.Remove(column);
            }
        }

        /// <summary>
        /// Clears every cached child collection and the linked report before the base reads the new
        /// row. Otherwise children loaded for an earlier ReportID would stay attached.
        /// </summary>
        protected override void Populate(OleDbDataReader reader)
        {
            _groups = null;
            _deletedGroups = null;
            _columns = null;
            _deletedColumns = null;
            _linkedPLReport = null;
            base.Populate(reader);
        }

        /// <summary>
        /// Allowed only on an unsaved report. It copies the type and appends a copy of each group,
        /// and of each column when includeColumns is true, to whatever this report already holds.
        /// The name and IDs are not copied.
        /// </summary>
        public void Copy(NLReport report, bool includeColumns)
        {
            if (this.RowState != DataRowState.Added)
                throw new Exception("Copy Report function is available only when saving a new report!");

            ReportType = report.ReportType;
            foreach (NLReportGroup nrg in report.Groups)
            {
                Groups.AddNew().Copy(nrg);
            }
            if (includeColumns)
            {
                foreach (NLReportColumn nrc in report.Columns)
                {
                    Columns.AddNew().Copy(nrc);
                }
            }
        }

        /// <summary>
        /// Gives each column with PeriodNo 0 a period. If another column of the same period type,
        /// value type and year type already has a number, the column takes that number plus one.
        /// Otherwise it takes a starting period from its type. Columns are handled in list order,
        /// so two Month columns with starting period 5 get 5 and then 6.
        /// </summary>
        public void SetColumnsDynamicPeriods(int startingPeriod)
        {
            foreach (NLReportColumn nrc in Columns)
            {
                if (nrc.PeriodNo == 0)
                {
                    NLReportColumn nrcSame = GetSameColumn(nrc);
                    if (nrcSame == null)
                        nrc.PeriodNo = GetStartingPeriod(startingPeriod,nrc);
                    else
                        nrc.PeriodNo = nrcSame.PeriodNo + 1;
                }
            }
        }

        /// <summary>
        /// Returns the last column in list order that matches on all three types and already has a
        /// period. It returns null when there is none.
        /// </summary>
        private NLReportColumn GetSameColumn(NLReportColumn c)
        {
            NLReportColumn result = null;
            foreach (NLReportColumn nrc in Columns)
            {
                if (nrc != c)
                    if (nrc.PeriodNo != 0)
                        if (nrc.PeriodType == c.PeriodType && nrc.ValueType == c.ValueType && nrc.ValueYearType == c.ValueYearType)
                            result = nrc;
            }
            return result;
        }

        /// <summary>
        /// Month types start at the given period, and quarter types start at the quarter holding
        /// that period. Year types, and any other type, start at 1.
        /// </summary>
        private int GetStartingPeriod(int startingPeriod, NLReportColumn column)
        {
            switch (column.PeriodType)
            {
                case PeriodTypeEnumX.Month:
                case PeriodTypeEnumX.PeriodToDateMonth:
                    return startingPeriod;
                case PeriodTypeEnumX.PeriodToDateQuarter:
                case PeriodTypeEnumX.Quarter:
                    return SageService.GetQuarterFromPeriod(startingPeriod);
                case PeriodTypeEnumX.PeriodToDateYear:
                case PeriodTypeEnumX.YearToDateCalc:
                    return 1;
            }
            return 1;
        }

        /// <summary>
        /// Allowed only on an unsaved report. A balance sheet loads the BS template, and every
        /// other type loads the PL template. LoadFromXMLString then rejects a template whose stored
        /// type differs from the one passed to it.
        /// </summary>
        public void CreateStandardEvdeViaReport()
        {
            if (this.RowState != DataRowState.Added)
                throw new Exception("Default Report Item creation is available only when saving a new report!");
            if (ReportType == ReportTypeEnum.BalanceSheet)
            {
                LoadFromXMLString(Properties.Resources.BribeRix_MRI_Report_BS, ReportTypeEnum.BalanceSheet);
                IsMcStandard = true;
            }
            else
            {
                LoadFromXMLString(Properties.Resources.BribeRix_MRI_Report_PL, ReportTypeEnum.ProfitAndLoss);
                IsMcStandard = true;
            }
        }

        /// <summary>
        /// Writes the report as a nested tree in this order: the report's fields, the groups with
        /// their items and ranges, then the columns. Each WriteStartElement has a matching
        /// WriteEndElement, so adding a level means adding both.
        /// </summary>
        public void SaveAsXML(string fileName)
        {
            //standard settings for the xml document
            System.Xml.XmlWriterSettings settings = new System.Xml.XmlWriterSettings();
            settings.Indent = true;
            //create the xml via the xml tw
            System.Xml.XmlWriter xml = System.Xml.XmlWriter.Create(fileName, settings);
            xml.WriteStartDocument();
            xml.WriteStartElement("NLReport");
            //write the record itself
            WriteRecord(xml, this);
            //write the groups
            xml.WriteStartElement("NLReportGroups");
            foreach (NLReportGroup nrg in Groups)
            {
                xml.WriteStartElement("NLReportGroup");
                WriteRecord(xml, nrg);
                xml.WriteStartElement("NLReportGroupItems");
                foreach (NLReportGroupItem nrgi in nrg.Items)
                {
                    xml.WriteStartElement("NLReportGroupItem");
                    WriteRecord(xml, nrgi);
                    xml.WriteStartElement("NLReportGroupItemRanges");
                    foreach (NLReportGroupItemRange nrgir in nrgi.Ranges)
                    {
                        xml.WriteStartElement("NLReportGroupItemRange");
                        WriteRecord(xml, nrgir);
                        xml.WriteEndElement();
                    }
                    // The first call closes the ranges container and the second closes the item
                    // element.
                    xml.WriteEndElement();
                    xml.WriteEndElement();
                }
                // The first call closes the items container and the second closes the group
                // element.
                xml.WriteEndElement();
                xml.WriteEndElement();
            }
            xml.WriteEndElement();
            xml.WriteStartElement("NLReportColumns");
            foreach (NLReportColumn nrc in Columns)
            {
                xml.WriteStartElement("NLReportColumn");
                WriteRecord(xml, nrc);
                xml.WriteEndElement();
            }
            xml.WriteEndElement();
            // Closes the root NLReport element opened at the start.
            xml.WriteEndElement();
            xml.WriteEndDocument();
            xml.Close();

            xml.Flush();
        }

        /// <summary>
        /// Writes each field with a value as an element named after the field, with the value in
        /// CDATA. Keys, foreign keys, the login name and the timestamp are left out, so an imported
        /// file always creates new records with new IDs. Values are written with ToString, so
        /// numbers and dates follow the current culture.
        /// </summary>
        private void WriteRecord(System.Xml.XmlWriter xml, Obtaza.Data.Core.OleDbBaseDataObject record)
        {
            foreach (Obtaza.Data.Core.DataField df in record.Fields)
            {
                //exclude fks and timestamp
                if (df.FieldName != FIELD_REPORTID && df.FieldName != FIELD_PLREPORTID && df.FieldName != "ReportColumnID"
                    && df.FieldName != "ReportGroupID" && df.FieldName != "ReportGroupItemID" 
                    && df.FieldName != "ReportGroupItemRangeID" && df.FieldName.ToLower() != "loginname" 
                    && df.FieldName.ToLower() != "recordtimestamp" && df.CurrentValue!=null)
                {
                    xml.WriteStartElement(df.FieldName);
                    xml.WriteCData(df.CurrentValue.ToString());
                    xml.WriteEndElement();
                }
            }
        }

        /// <summary>
        /// Reads the whole file as text and hands it to LoadFromXMLString.
        /// </summary>
        public void LoadFromXML(string fileName, ReportTypeEnum type)
        {
            LoadFromXMLString(System.IO.File.ReadAllText(fileName), type);
        }

        /// <summary>
        /// Fills this report from XML in the layout that SaveAsXML writes. New groups, items,
        /// ranges and columns are added to the existing collections, with their parent links set,
        /// and nothing is saved until Update runs.
        /// </summary>
        public void LoadFromXMLString(string xmlString, ReportTypeEnum type)
        {
            //load and go through the xml document
            System.Xml.XmlDocument xml = new System.Xml.XmlDocument();
            // With no resolver, external entities and DTDs named in the input are not fetched.
            xml.XmlResolver = null;
            xml.LoadXml(xmlString);

            //report
            System.Xml.XmlElement eReport = (System.Xml.XmlElement)xml.GetElementsByTagName("NLReport")[0];
            // The first NLReport element overwrites this report's fields, including its type. The
            // check that follows compares that type with the type the caller expects.
            ReadFromRecord(eReport, this);
            if(ReportType!=type)
                throw new Exception(string.Format("The report you are trying to import is of the wrong type: {0}, you are on {1} Report", ReportType,type));
            //report groups
            foreach (System.Xml.XmlElement eGroup in xml.GetElementsByTagName("NLReportGroup"))
            {
                NLReportGroup nrg = Groups.AddNew();
                nrg.ParentReport = this;
                ReadFromRecord(eGroup, nrg);
                //report items
                foreach (System.Xml.XmlElement eItem in eGroup.GetElementsByTagName("NLReportGroupItem"))
                {
                    NLReportGroupItem nrgi = nrg.Items.AddNew();
                    nrgi.ParentGroup = nrg;
                    ReadFromRecord(eItem, nrgi);
                    //report ranges
                    foreach (System.Xml.XmlElement eRange in eItem.GetElementsByTagName("NLReportGroupItemRange"))
                    {
                        NLReportGroupItemRange nrgir = nrgi.Ranges.AddNew();
                        nrgir.ParentGroupItem = nrgi;
                        ReadFromRecord(eRange, nrgir);
                    }
                }
            }
            //report columns
            foreach (System.Xml.XmlElement eColumn in xml.GetElementsByTagName("NLReportColumn"))
            {
                NLReportColumn nrc = Columns.AddNew();
                ReadFromRecord(eColumn, nrc);
            }
        }

        /// <summary>
        /// Each child element is matched to a field by name. Names with no matching field, such as
        /// the nested container elements, are skipped. The text is stored as a string and the field
        /// is marked dirty so that Update writes it.
        /// </summary>
        private void ReadFromRecord(System.Xml.XmlElement xml, Obtaza.Data.Core.OleDbBaseDataObject record)
        {
            foreach (System.Xml.XmlElement e in xml.ChildNodes)
            {
                Obtaza.Data.Core.DataField df = GetField(record, e.Name);
                if (df != null)
                {
                    df.CurrentValue = e.InnerText;
                    df.IsDirty = true;
                }
            }
        }
        /// <summary>
        /// Searches the fields one by one, ignoring case, and returns null when no field has the
        /// name.
        /// </summary>
        private Obtaza.Data.Core.DataField GetField(Obtaza.Data.Core.OleDbBaseDataObject record, string name)
        {
            foreach (Obtaza.Data.Core.DataField df in record.Fields)
            {
                if (df.FieldName.ToLower() == name.ToLower())
                    return df;
            }
            return null;
        }

        public NLReport()
            : base()
        {
        }

    }

    /// <summary>
    /// A single report column. Its period type, value type and year type are enums stored as
    /// integer IDs. The subtotal and grand total are kept only in memory.
    /// </summary>
    public class NLReportColumn : Obtaza.PrideLia.COVelmeria.PersistentObjects.PersistentNLReportColumn
    {
        public const string FIELD_PeriodType = "PeriodType";
        public const string FIELD_ValueType = "ValueType";
        public const string FIELD_ValueYearType = "ValueYearType";
        public const string FIELD_ReportColumnID = FIELD_REPORTCOLUMNID;
        public const string FIELD_Title = FIELD_TITLE;
        public const string FIELD_PeriodNo = FIELD_PERIODNO;
        public const string FIELD_SortIndex = FIELD_SORTINDEX;

        /// <summary>
        /// Plain values that callers set. They are not loaded or saved with the record, and Copy
        /// does not carry them.
        /// </summary>
        private decimal _subTotal;
        private decimal _grandTotal;

        public PeriodTypeEnumX PeriodType
        {
            get
            {
                return (PeriodTypeEnumX)PeriodTypeID;
            }
            set
            {
                PeriodTypeID = Convert.ToInt32(value);
            }
        }
        public ValueTypeEnum ValueType
        {
            get
            {
                return (ValueTypeEnum)ValueTypeID;
            }
            set
            {
                ValueTypeID = Convert.ToInt32(value);
            }
        }
        public ValueYearEnum ValueYearType
        {
            get
            {
                return (ValueYearEnum)ValueYearID;
            }
            set
            {
                ValueYearID = Convert.ToInt32(value);
            }
        }
        /// <summary>
        /// The first period number the column covers. For example, Quarter 3 starts at 7, while
        /// every period-to-date type starts at 1.
        /// </summary>
        public int PeriodMonthStart
        {
            get
            {
                switch (PeriodType)
                {
                    case PeriodTypeEnumX.Month:
                        return this.PeriodNo;
                    case PeriodTypeEnumX.PeriodToDateMonth:
                        return 1;
                    case PeriodTypeEnumX.PeriodToDateQuarter:
                        return 1;
                    case PeriodTypeEnumX.Quarter:
                        return this.PeriodNo * 3 - 2;
                    case PeriodTypeEnumX.PeriodToDateYear:
                        return 1;
                    case PeriodTypeEnumX.YearToDateCalc:
                        return 1;
                    default:
                        return this.PeriodNo;
                }
            }
        }
        /// <summary>
        /// The last period number the column covers. For example, Quarter 3 and PeriodToDateQuarter
        /// 3 both end at 9. A year type ends at PeriodNo when it covers all periods to date, and at
        /// 12 otherwise.
        /// </summary>
        public int PeriodMonthEnd
        {
            get
            {
                switch (PeriodType)
                {
                    case PeriodTypeEnumX.Month:
                        return this.PeriodNo;
                    case PeriodTypeEnumX.PeriodToDateMonth:
                        return this.PeriodNo;
                    case PeriodTypeEnumX.PeriodToDateQuarter:
                        return this.PeriodNo * 3;
                    case PeriodTypeEnumX.Quarter:
                        return this.PeriodNo * 3;
                    case PeriodTypeEnumX.PeriodToDateYear:
                        {
                            if (ValueYearType == ValueYearEnum.AllPeriodsToDate)
                                return this.PeriodNo;
                            else
                                return 12;
                        }
                    case PeriodTypeEnumX.YearToDateCalc:
                        {
                            if (ValueYearType == ValueYearEnum.AllPeriodsToDate)
                                return this.PeriodNo;
                            else
                                return 12;
                        }
                    default:
                        return this.PeriodNo;
                }
            }
        }

        public decimal SubTotal
        {
            get
            {
                return _subTotal;
            }
            set
            {
                _subTotal = value;
            }
        }
        public decimal GrandTotal
        {
            get
            {
                return _grandTotal;
            }
            set
            {
                _grandTotal = value;
            }
        }

        /// <summary>
        /// Builds the column heading from the periods at PeriodMonthStart and PeriodMonthEnd. Both
        /// periods are looked up first, for every period type. A Month heading shows the month name
        /// for the current year, FUTURE for period 13, and otherwise the month and year one year
        /// back. Range headings put the first and last period on separate lines.
        /// </summary>
        public string GetHeaderDescription()
        {
            SagePeriod from = SageService.Periods.GetPeriod(PeriodMonthStart);
            SagePeriod to = SageService.Periods.GetPeriod(PeriodMonthEnd);
            switch (PeriodType)
            {
                case PeriodTypeEnumX.Month:
                    if (ValueYearType == ValueYearEnum.Current)
                        return from.PeriodStartDate.ToString("MMMM");
                    else
                        if (PeriodNo == 13)
                            return "FUTURE";
                        else
                            return from.PeriodStartDate.AddYears(-1).ToString("MMMM-yyyy");
                case PeriodTypeEnumX.CostOverSalesRatio:
                    return "Ratio";
                case PeriodTypeEnumX.YearToDateCalc:
                    return "Year to Date";
                default:
                    {
                        if (ValueYearType == ValueYearEnum.Current)
                            return string.Format("{1}{0}{2}", Environment.NewLine, from.PeriodStartDate.ToString("MMMM-yyyy"), to.PeriodStartDate.ToString("MMMM-yyyy"));
                        else if (ValueYearType == ValueYearEnum.Previous)
                            return string.Format("{1}{0}{2}", Environment.NewLine, from.PeriodStartDate.AddYears(-1).ToString("MMMM-yyyy"), to.PeriodStartDate.AddYears(-1).ToString("MMMM-yyyy"));
                        else if (ValueYearType == ValueYearEnum.AllPeriodsToDate)
                            return "Year to Date";
                        else
                            return "Unknown";
                    }
            }
        }

        /// <summary>
        /// Copies only the six layout values. The ReportID is left for the caller to set, and
        /// Update sets it when it saves the report.
        /// </summary>
        public void Copy(NLReportColumn reportColumn)
        {
            this.PeriodNo = reportColumn.PeriodNo;
            this.PeriodType = reportColumn.PeriodType;
            this.SortIndex = reportColumn.SortIndex;
            this.Title = reportColumn.Title;
            this.ValueType = reportColumn.ValueType;
            this.ValueYearType = reportColumn.ValueYearType;
        }

        /// <summary>
        /// Fills in the login name and the timestamp when they are missing, and rejects a blank
        /// title. Update calls it before every write.
        /// </summary>
        public void ValidateForUpdate()
        {
            if (string.IsNullOrEmpty(LoginName))
                LoginName = Component.SageApplication.SageUserName;
            if (string.IsNullOrEmpty(this.Title))
                throw new Exception(NLReports.Resources.msg_TitleCannotBeLeftBlank);
            if (RecordTimeStamp <= MyDateTime.MinValue)
                RecordTimeStamp = DateTime.Now;
        }
        public override void Update()
        {
            ValidateForUpdate();
            base.Update();
        }

        public NLReportColumn()
            : base()
        {
        }
    }

    /// <summary>
    /// The column collection for one report, with new entries marked Added so they are inserted on
    /// save.
    /// </summary>
    public class NLReportColumns : Obtaza.PrideLia.COVelmeria.PersistentObjects.PersistentNLReportColumnCollection<NLReportColumn>
    {
        public const string TABLE_NAME = NLReportColumn.TABLE_NAME;

        /// <summary>
        /// True when any column is dirty, and false for an empty collection.
        /// </summary>
        public bool IsDirty
        {
            get
            {
                foreach (NLReportColumn nrc in this)
                {
                    if (nrc.IsDirty)
                        return true;
                }
                return false;
            }
        }

        public NLReportColumns()
            : base(Component.DataServer)
        { }

        protected override object AddNewCore()
        {
            NLReportColumn result = (NLReportColumn) base.AddNewCore();
            result.RowState = DataRowState.Added;
            return result;
        }

        /// <summary>
        /// Orders by SortIndex, so the default balance sheet columns load as Actual (10) and then
        /// YTD (20).
        /// </summary>
        public bool LoadByReportID(int reportID)
        {
            string sql = "select * from {0} where {1}={2} order by {3}";
            sql = string.Format(sql, "[NLReportColumn]", "ReportID", reportID.ToString(), "SortIndex");
            return Load(PrepareTextCommand(sql));
        }
    }
}
