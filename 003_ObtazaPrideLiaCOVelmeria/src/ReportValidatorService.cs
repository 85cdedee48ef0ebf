/*
 * Checks how an NLReport maps nominal codes, in two ways, and shows any problems in a modal form.
 * ValidateOverlap finds nominal codes that more than one group item or sub range of the report
 * claims. It scans every code between the lowest and highest bounds that the report's items and
 * ranges use. VlidateReport walks each chart-of-accounts category from SageService and records the
 * nominal codes in it that the report does not map. Both passes first reset the shared report,
 * exception list and lookup tables, then gather problems through AddException, and finish in
 * ShowErrors, which returns true only when nothing was recorded.
 */
using System;
using System.Data;
using System.Linq;
using System.Text;
using Obtaza.PrideLia.COVelmeria.ObjectStore.BusinessObjects;
using Obtaza.PrideLia.COVelmeria.Forms;

namespace Obtaza.PrideLia.COVelmeria
{
    /// <summary>
    /// The fields are overwritten at the start of each public validate method, so one instance
    /// reports only on its latest run.
    /// </summary>
    public class ReportValidatorService
    {
        /// <summary>
        /// Each row supplies CATEGORY, NAME, LOW and HIGH for one category range; only
        /// VlidateReport loads it.
        /// </summary>
        private DataTable _chartOfAccounts;
        /// <summary>
        /// Maps CATEGORY numbers to TITLE text; only VlidateReport loads it, so the int
        /// AddException overload depends on that pass.
        /// </summary>
        private DataTable _catgeoryNames;
        /// <summary>
        /// Nominal list, looked up by ACCOUNT_REF for existence and NAME; both validate methods
        /// reload it.
        /// </summary>
        private DataTable _nominalCodes;
        private NLReport _report;
        private bool _isSageValidation;
        private ReportValidatorServiceExceptions _exceptions;

        #region Properties
        public NLReport Report
        {
            get
            {
                if (_report == null) { _report = new NLReport(); }
                return _report;
            }
        }

        public bool IsSageValidation
        {
            get { return _isSageValidation; }
        }

        /// <summary>
        /// Created lazily, so reading it before any validation gives an empty list rather than
        /// null.
        /// </summary>
        public ReportValidatorServiceExceptions Exceptions
        {
            get
            {
                if (_exceptions == null) { _exceptions = new ReportValidatorServiceExceptions(); }
                return _exceptions;
            }
        }
        #endregion

        #region Validate Overlap
        /// <summary>
        /// Returns true when no nominal code is claimed twice. For each code from the minimum to
        /// the maximum bound that is in the nominal list, it loads the report's items and sub
        /// ranges that LoadByNominalCode returns for that code. More than one in total counts as an
        /// overlap, and every one is recorded. Example: code 4000 in item Sales and in a sub range
        /// of item Other gives two exceptions, the second named "Other - SUB RANGE".
        /// </summary>
        public bool ValidateOverlap(NLReport report)
        {
            _report = report;
            _exceptions = new ReportValidatorServiceExceptions();
            _isSageValidation = false;
            _nominalCodes = SageService.GetNominalList();

            int minNominalCode = ValidateOverlap_GetMinNominalCode();
            int maxNominalCode = ValidateOverlap_GetMaxNominalCode();
            for (int i = minNominalCode; i <= maxNominalCode; i++)
            {
                if (NominalExists(i))
                {
                    NLReportGroupItems nlItems = new NLReportGroupItems();
                    nlItems.LoadByNominalCode(_report.ReportID, i);

                    NLReportGroupItemRanges nlItemRanges = new NLReportGroupItemRanges();
                    nlItemRanges.LoadByNominalCode(_report.ReportID, i);

                    // Zero matches means the code is simply unmapped, which this pass does not
                    // report.
                    if ((nlItems.Count + nlItemRanges.Count) > 1)
                    {
                        string nomDescr = GetNominalDescription(i);
                        foreach (NLReportGroupItem m in nlItems)
                        {
                            AddException(m.ParentGroup.GroupName, m.ItemName, i, nomDescr);
                        }

                        foreach (NLReportGroupItemRange mr in nlItemRanges)
                        {
                            AddException(mr.ParentGroupItem.ParentGroup.GroupName, string.Format("{0} - SUB RANGE", mr.ParentGroupItem.ItemName), i, nomDescr);
                        }
                    }
                }
            }

            return ShowErrors();
        }

        /// <summary>
        /// Takes the lowest start across both items and sub ranges, so the scan also covers codes
        /// that only a range reaches; e.g. items starting at 1000 and a range at 0500 give 500.
        /// </summary>
        private int ValidateOverlap_GetMinNominalCode()
        {
            int minGroupItem = ValidateOverlap_SQL_GetMinNominalCode();
            int minGroupItemRange = VlaidateOverlap_SQL_GetMinNominalCodeRange();
            if (minGroupItemRange < minGroupItem) { return minGroupItemRange; }
            return minGroupItem;
        }

        private int ValidateOverlap_SQL_GetMinNominalCode()
        {
            StringBuilder sb = new StringBuilder();
            sb.AppendLine(string.Format("select    Min(Val(c.{0}))", NLReportGroupItem.FIELD_NominalCodeLow));
            sb.AppendLine(string.Format("from\t{0} a, {1} b, {2} c", "[NLReport]", "[NLReportGroup]", "[NLReportGroupItem]"));
            sb.AppendLine(string.Format("where\ta.{0} = b.{1}", NLReport.FIELD_ReportID, NLReportGroup.FIELD_ReportID));
            sb.AppendLine(string.Format("and\tb.{0} = c.{1}", NLReportGroup.FIELD_ReportGroupID, NLReportGroupItem.FIELD_ReportGroupID));
            // Codes that Val evaluates to 0 are left out, so empty or zero bounds don't pull the
            // minimum down to 0.
            sb.AppendLine(string.Format("and\tVal(c.{0})<>0", NLReportGroupItem.FIELD_NominalCodeLow));
            sb.AppendLine(string.Format("and\ta.{0} = {1}", NLReport.FIELD_ReportID, _report.ReportID));

            return ComponentManager.ExecuteScalarAsInt(ComponentManager.PrepareSPCommand(sb.ToString()));
        }

        private int VlaidateOverlap_SQL_GetMinNominalCodeRange()
        {
            StringBuilder sb = new StringBuilder();
            sb.AppendLine(string.Format("select    Min(Val(d.{0}))", NLReportGroupItemRange.FIELD_NominalCodeLow));
            sb.AppendLine(string.Format("from\t{0} a, {1} b, {2} c, {3} d", "[NLReport]", "[NLReportGroup]", "[NLReportGroupItem]", "[NLReportGroupItemRange]"));
            sb.AppendLine(string.Format("where\ta.{0} = b.{1}", NLReport.FIELD_ReportID, NLReportGroup.FIELD_ReportID));
            sb.AppendLine(string.Format("and\tb.{0} = c.{1}", NLReportGroup.FIELD_ReportGroupID, NLReportGroupItem.FIELD_ReportGroupID));
            sb.AppendLine(string.Format("and\tc.{0} = d.{1}", NLReportGroupItem.FIELD_ReportGroupItemID, NLReportGroupItemRange.FIELD_ReportGroupItemID));
            sb.AppendLine(string.Format("and\tVal(d.{0})<>0", NLReportGroupItemRange.FIELD_NominalCodeLow));
            sb.AppendLine(string.Format("and\ta.{0} = {1}", NLReport.FIELD_ReportID, _report.ReportID));

            return ComponentManager.ExecuteScalarAsInt(ComponentManager.PrepareSPCommand(sb.ToString()));
        }

        /// <summary>
        /// Highest end code of items and sub ranges, used as the inclusive upper limit of the scan.
        /// </summary>
        private int ValidateOverlap_GetMaxNominalCode()
        {
            int maxGroupItem = ValidateOverlap_SQL_GetMaxNominalCode();
            int maxGroupItemRange = ValidateOverlap_SQL_GetMaxNominalCodeRange();
            if (maxGroupItemRange > maxGroupItem) { return maxGroupItemRange; }
            return maxGroupItem;
        }

        private int ValidateOverlap_SQL_GetMaxNominalCode()
        {
            StringBuilder sb = new StringBuilder();
            sb.AppendLine(string.Format("select    Max(Val(c.{0}))", NLReportGroupItem.FIELD_NominalCodeHigh));
            sb.AppendLine(string.Format("from\t{0} a, {1} b, {2} c", "[NLReport]", "[NLReportGroup]", "[NLReportGroupItem]"));
            sb.AppendLine(string.Format("where\ta.{0} = b.{1}", NLReport.FIELD_ReportID, NLReportGroup.FIELD_ReportID));
            sb.AppendLine(string.Format("and\tb.{0} = c.{1}", NLReportGroup.FIELD_ReportGroupID, NLReportGroupItem.FIELD_ReportGroupID));
            sb.AppendLine(string.Format("and\tVal(c.{0})<>0", NLReportGroupItem.FIELD_NominalCodeHigh));
            sb.AppendLine(string.Format("and\ta.{0} = {1}", NLReport.FIELD_ReportID, _report.ReportID));

            return ComponentManager.ExecuteScalarAsInt(ComponentManager.PrepareSPCommand(sb.ToString()));
        }

        private int ValidateOverlap_SQL_GetMaxNominalCodeRange()
        {
            StringBuilder sb = new StringBuilder();
            sb.AppendLine(string.Format("select    Max(Val(d.{0}))", NLReportGroupItemRange.FIELD_NominalCodeHigh));
            sb.AppendLine(string.Format("from\t{0} a, {1} b, {2} c, {3} d", "[NLReport]", "[NLReportGroup]", "[NLReportGroupItem]", "[NLReportGroupItemRange]"));
            sb.AppendLine(string.Format("where\ta.{0} = b.{1}", NLReport.FIELD_ReportID, NLReportGroup.FIELD_ReportID));
            sb.AppendLine(string.Format("and\tb.{0} = c.{1}", NLReportGroup.FIELD_ReportGroupID, NLReportGroupItem.FIELD_ReportGroupID));
            sb.AppendLine(string.Format("and\tc.{0} = d.{1}", NLReportGroupItem.FIELD_ReportGroupItemID, NLReportGroupItemRange.FIELD_ReportGroupItemID));
            sb.AppendLine(string.Format("and\tVal(d.{0})<>0", NLReportGroupItemRange.FIELD_NominalCodeHigh));
            sb.AppendLine(string.Format("and\ta.{0} = {1}", NLReport.FIELD_ReportID, _report.ReportID));

            return ComponentManager.ExecuteScalarAsInt(ComponentManager.PrepareSPCommand(sb.ToString()));
        } 
        #endregion

        #region Validate Report
        /// <summary>
        /// Returns true when every checked nominal code in this report type's categories is mapped
        /// by an item or sub range, and throws when the chart ID has no rows. With ignoreDoNotUse,
        /// categories and nominal codes whose names carry a do-not-use marker are skipped.
        /// </summary>
        public bool VlidateReport(NLReport report, int sageChartID, bool ignoreDoNotUse)
        {
            _report = report;
            _exceptions = new ReportValidatorServiceExceptions();
            _isSageValidation = true;
            _chartOfAccounts = SageService.GetChartOfAccount(sageChartID);
            _catgeoryNames = SageService.GetChartOfAccountCategories(sageChartID);
            _nominalCodes = SageService.GetNominalList();

            if (_chartOfAccounts.Rows.Count == 0)
            {
                throw new Exception(string.Format("No Chart of Accounts could be found in Sage for ID: {0}", sageChartID));
            }
            
            foreach (DataRow coaCategory in _chartOfAccounts.Rows)
            {
                // These are declared outside the try so the catch can report the category and the
                // last code reached; -1 remains when the failure comes before that value is set.
                int nominalCode = -1;
                int categoryID = -1;
                string categoryItem = string.Empty;
                try
                {
                    categoryID = Convert.ToInt32(coaCategory["CATEGORY"]);
                    categoryItem = coaCategory["NAME"].ToString();
                    
                    if (ignoreDoNotUse && IsDoNotUser(categoryItem)) { continue; }

                    string low = coaCategory["LOW"].ToString();
                    string high = coaCategory["HIGH"].ToString();
                    int loopLow = Convert.ToInt32(coaCategory["LOW"]);
                    int loopHigh = Convert.ToInt32(coaCategory["HIGH"]);

                    if (!VlidateReport_IsCategoryInReport(categoryID)) { continue; }

                    for (int loopCode = loopLow; loopCode <= loopHigh; loopCode++)
                    {
                        nominalCode = loopCode;

                        // Each code is also compared as four-digit text against the stored bounds;
                        // e.g. LOW "0100", HIGH "0199" and code 150 give "0150", which lies
                        // between them, so the code is checked.
                        int lowReturn = string.Compare(loopCode.ToString("0000"), low);
                        int highReturn = string.Compare(loopCode.ToString("0000"), high);

                        if (lowReturn >= 0 && highReturn <= 0)
                        {
                            string nominalDescription = GetNominalDescription(loopCode);
                            // An empty description means the code is not in the nominal list, so
                            // codes in the range that don't exist are not reported.
                            if (!string.IsNullOrEmpty(nominalDescription))
                            {
                                if ((!ignoreDoNotUse) || (!IsDoNotUser(nominalDescription)))
                                {
                                    if (!VlidateReport_IsNominalInReport(loopCode))
                                    {
                                        AddException(categoryID, categoryItem, loopCode, nominalDescription);
                                    }
                                }
                            }
                        }
                    }
                }
                catch (Exception ex)
                {
                    // A failure in one row, such as a non-numeric CATEGORY, LOW or HIGH, becomes
                    // an exception prefixed "ERROR:", and the remaining rows are still processed.
                    AddException(categoryID, categoryItem, nominalCode, string.Format("ERROR: {0}", ex.Message));
                }
            }

            return ShowErrors();
        } 

        /// <summary>
        /// Categories 4 and below belong to ProfitAndLoss reports and those above 4 to BalanceSheet
        /// reports; any other report type matches no category, so nothing is checked.
        /// </summary>
        private bool VlidateReport_IsCategoryInReport(int category)
        {
            if (category <= 4 && _report.ReportType == ReportTypeEnum.ProfitAndLoss) { return true; }
            if (category > 4 && _report.ReportType == ReportTypeEnum.BalanceSheet) { return true; }
            return false;
        }

        /// <summary>
        /// Returns "UNEXPECTED ERROR" for the -1 placeholder, "UNKNOWN" when no row has that
        /// CATEGORY, and otherwise the first matching TITLE.
        /// </summary>
        private string VlidateReport_GetCategoryName(int catgeroy)
        {
            if (catgeroy == -1) { return "UNEXPECTED ERROR"; }
            DataView dv = new DataView(_catgeoryNames);
            dv.RowFilter = string.Format("CATEGORY = {0}", catgeroy);
            if (dv.Count == 0)
            {
                return "UNKNOWN";
            }
            return dv[0]["TITLE"].ToString();
        }

        /// <summary>
        /// A code counts as mapped when either an item or a sub range of this report loads for it;
        /// ranges are tried only when no item loads.
        /// </summary>
        private bool VlidateReport_IsNominalInReport(int nominalCode)
        {
            NLReportGroupItems items = new NLReportGroupItems();
            if (items.LoadByNominalCode(_report.ReportID, nominalCode)) { return true; }

            NLReportGroupItemRanges ranges = new NLReportGroupItemRanges();
            if (ranges.LoadByNominalCode(_report.ReportID, nominalCode)) { return true; }

            return false;
        } 
        #endregion

        #region Functions
        private void AddException(int category, string categoryItem, int nominal, string nominalDescr)
        {
            AddException(VlidateReport_GetCategoryName(category), categoryItem, nominal, nominalDescr);
        }

        private void AddException(string category, string categoryItem, int nominal, string nominalDescr)
        {
            if (_exceptions == null) { _exceptions = new ReportValidatorServiceExceptions(); }
            _exceptions.Add(new ReportValidatorServiceException(category, categoryItem, nominal, nominalDescr));
        }

        /// <summary>
        /// Case-insensitive search for five spellings of a do-not-use marker anywhere in the text;
        /// e.g. "Suspense (DO NOT USE)" gives true.
        /// </summary>
        private bool IsDoNotUser(string value)
        {
            string v = value.Trim().ToLower();
            if (v.Contains("do not use")) { return true; }
            if (v.Contains("do-not-use")) { return true; }
            if (v.Contains("do notuse")) { return true; }
            if (v.Contains("donot use")) { return true; }
            if (v.Contains("donotuse")) { return true; }

            return false;
        }

        /// <summary>
        /// Returns the NAME of the first row whose ACCOUNT_REF equals the code's plain decimal
        /// text, or "UNKNOWN" when that name is empty. It returns an empty string when no row
        /// matches or the lookup throws, and VlidateReport relies on that empty string to skip the
        /// code.
        /// </summary>
        private string GetNominalDescription(int nominalCode)
        {
            try
            {
                DataView dv = new DataView(_nominalCodes);
                dv.RowFilter = string.Format("ACCOUNT_REF = '{0}'", nominalCode);
                if(dv.Count == 0)
                {
                    return string.Empty;
                }
                string result = dv[0]["NAME"].ToString();
                if (string.IsNullOrEmpty(result))
                {
                    result = "UNKNOWN";
                }
                return result;
            }
            catch (Exception)
            {
                return string.Empty;
            }
        }

        /// <summary>
        /// Uses the same ACCOUNT_REF filter as GetNominalDescription but without its catch, so a
        /// filter error reaches the caller.
        /// </summary>
        private bool NominalExists(int nominalCode)
        {
            DataView dv = new DataView(_nominalCodes);
            dv.RowFilter = string.Format("ACCOUNT_REF = '{0}'", nominalCode);
            return dv.Count > 0;
        }

        /// <summary>
        /// When there are exceptions, it passes this service to the form, shows the form modally
        /// and returns false once the form closes; otherwise it returns true without any UI.
        /// </summary>
        private bool ShowErrors()
        {
            if (_exceptions.Count > 0)
            {
                ReportValidatorServiceExceptionForm frm = new ReportValidatorServiceExceptionForm();
                frm.InitializeForm(this);
                frm.ShowDialog();
                return false;
            }
            return true;
        } 
        #endregion

    }
}
