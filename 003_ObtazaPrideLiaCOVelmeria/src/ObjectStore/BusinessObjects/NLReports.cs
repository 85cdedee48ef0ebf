/*
 * Collection of report headers. Loaders select reports by type, by PL report ID or by the standard
 * flag, and Fetch returns one report by ID. DeleteFull removes a report with its columns, groups,
 * items and ranges inside one DataServer transaction. Reports created through AddNew start in the
 * Added row state, and IsDirty is true when any loaded report reports a change.
 */
using System;
using System.ComponentModel;
using System.Data;
using System.Data.OleDb;
using Obtaza.CodeBase;
using Obtaza.PrideLia.COVelmeria.PersistentObjects;

namespace Obtaza.PrideLia.COVelmeria.ObjectStore.BusinessObjects
{
    public class NLReports : PersistentNLReportCollection<NLReport>
    {
        /// <summary>The collection's messages, read from the project's resources.</summary>
        internal class Resources : Properties.Resources { }

        public const string TABLE_NAME = NLReport.TABLE_NAME;

        public bool IsDirty
        {
            get
            {
                foreach (NLReport i in this)
                {
                    if(i.IsDirty) {return true;}
                }
                
                return false;
            }
        }

        /// <summary>
        /// Sets OrderBy to Name; the text-command loaders below supply their own order by clause.
        /// </summary>
        public NLReports() : base(SageL50Shell.Core.Component.DataServer) { this.OrderBy = "Name"; }

        protected override object AddNewCore()
        {
            NLReport rept = (NLReport)base.AddNewCore();
            rept.RowState = DataRowState.Added;
            return rept;
        }

        /// <summary>
        /// Reports of one type, sorted by name, with the enum written as its integer value.
        /// </summary>
        public bool Load(ReportTypeEnum reportType)
        {
            string sqlString = "select * from {0} where {1}={2} order by {3}";
            sqlString = String.Format(sqlString, NLReports.TABLE_NAME, NLReport.FIELD_ReportTypeID, 
                Convert.ToInt32(reportType), NLReport.FIELD_Name);
            return this.Load(this.PrepareTextCommand(sqlString));
        }

        /// <summary>
        /// Reports linked to one PL report, ordered by ReportID.
        /// </summary>
        public bool LoadByPLReportID(int plReportID)
        {
            string sqlString = "select * from {0} where {1}={2} order by {3}";
            sqlString = String.Format(sqlString, NLReports.TABLE_NAME, NLReport.FIELD_PLReportID, plReportID, NLReport.FIELD_ReportID);
            return this.Load(this.PrepareTextCommand(sqlString));
        }

        /// <summary>
        /// Like Load(reportType), but limited to rows whose IsMcStandard column equals -1, and
        /// ordered by ReportID.
        /// </summary>
        public bool LoadMcStandards(ReportTypeEnum reportType)
        {
            string sqlString = "select * from {0} where {1}={2} and {3}=-1 order by {4}";
            sqlString = String.Format(sqlString, NLReports.TABLE_NAME, NLReport.FIELD_ReportTypeID,
                Convert.ToInt32(reportType), NLReport.FIELD_IsMcStandard, NLReport.FIELD_ReportID);
            return this.Load(this.PrepareTextCommand(sqlString));
        }

        public void DeleteFull(int reportID)
        {
            try
            {
                SageL50Shell.Core.Component.DataServer.BeginTransaction();

                // Ranges are deleted first by joining group to item to range for the report's
                // groups; the join needs the item rows, so it must run before the items are
                // deleted.
                string sqlCommand = "delete c.* from {0} a, {1} b, {2} c where	a.{3} = b.{4} and b.{5} = c.{6} and a.{7} = {8}";
                sqlCommand = String.Format(sqlCommand, NLReportGroups.TABLE_NAME, NLReportGroupItems.TABLE_NAME, NLReportGroupItemRanges.TABLE_NAME,
                    NLReportGroup.FIELD_ReportGroupID, NLReportGroupItem.FIELD_ReportGroupID, NLReportGroupItem.FIELD_ReportGroupItemID, NLReportGroupItemRange.FIELD_ReportGroupItemID,
                    NLReport.FIELD_ReportID, reportID);

                OleDbCommand cmdA = (OleDbCommand)this.PrepareTextCommand(sqlCommand);

                string sqlString = "delete from {0} where {1}={2}";
                OleDbCommand cmdColumns = (OleDbCommand)this.PrepareTextCommand(String.Format(sqlString, NLReportColumns.TABLE_NAME, NLReport.FIELD_ReportID, reportID));

                // Item rows are found through the group table, so items go before groups. The join
                // uses the one ReportGroupID column name for both tables.
                string sqlCommandB = "delete b.* from {0} a, {1} b where	a.{2} = b.{2} and a.{3} = {4}";
                sqlCommandB = String.Format(sqlCommandB, NLReportGroups.TABLE_NAME, NLReportGroupItems.TABLE_NAME, NLReportGroupItem.FIELD_ReportGroupID,
                    NLReport.FIELD_ReportID, reportID);
                OleDbCommand cmdB = (OleDbCommand)this.PrepareTextCommand(sqlCommandB);

                OleDbCommand cmdC = (OleDbCommand)this.PrepareTextCommand(String.Format(sqlString, NLReportGroups.TABLE_NAME, NLReportGroup.FIELD_ReportID, reportID));
                OleDbCommand cmdD = (OleDbCommand)this.PrepareTextCommand(String.Format(sqlString, TABLE_NAME, NLReport.FIELD_ReportID, reportID));

                // Order is ranges, columns, items, groups, then the report row, so every child is
                // removed before its parent.
                cmdA.ExecuteNonQuery();
                cmdColumns.ExecuteNonQuery();
                cmdB.ExecuteNonQuery();
                cmdC.ExecuteNonQuery();
                cmdD.ExecuteNonQuery();

                SageL50Shell.Core.Component.DataServer.Commit();
            }
            catch (Exception)
            {
                // Any failure rolls back all five deletes, then rethrows the original exception.
                SageL50Shell.Core.Component.DataServer.Rollback();
                throw;
            }
        }

        public static NLReport Fetch(int nlReportID)
        {
            NLReports reports = new NLReports();
            if (reports.Load(nlReportID)) { return reports.First; }
            else { return null; }
        }

        /// <summary>
        /// Wraps the base AddNew and sets ReportType, so the new report starts Added with the given
        /// type.
        /// </summary>
        public NLReport AddNew(ReportTypeEnum reportType)
        {
            NLReport report = this.AddNew();
            report.ReportType = reportType;
            return report;
        }
    }
}
