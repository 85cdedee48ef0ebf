/*
 * Builds and runs SQL in the Jet/Access dialect (bracketed table names and #MM/dd/yyyy# date
 * literals). The SQL totals supplier invoice and credit lines joined to their headers and supplier
 * invoices. Callers set the filter and grouping properties and then call ExecuteQuery, which
 * produces a pending query, a posted query, or a union of both depending on PostedFilter. Each
 * query is assembled from select, filter, group-by and optional order-by segments. Static helpers
 * return one document's totals, and produce the insert and delete scripts that move a posting's
 * headers and lines from the pending tables to the posted ones.
 */
using System;
using System.Data;
using System.Globalization;
using System.Text;

using Obtaza.CodeBase;
using Obtaza.PrideLia;
using Obtaza.PrideLia.Franchise.BusinessObjects;

namespace Obtaza.PrideLia.Franchise.DrillDown
{
    public class DrillDownQueryEngine
    {
        #region Constants
        /// <summary>
        /// FIELD_SupplierInvoiceID is also used directly as the join and filter column name in the
        /// generated SQL.
        /// </summary>
        public const string FIELD_PostedFilter = "PostedFilter";
        public const string FIELD_DocumentTypeFilter = "DocumentTypeFilter";
        public const string FIELD_IncludeNominal = "IncludeNominal";
        public const string FIELD_IncludeDepartment = "IncludeDepartment";
        public const string FIELD_IncludeTax = "IncludeTax";
        public const string FIELD_SupplierInvoiceID = "SupplierInvoiceID";
        public const string FIELD_DocumentNumber = "DocumentNumber";
        public const string FIELD_DateFrom = "DateFrom";
        public const string FIELD_DateTo = "DateTo";
        #endregion

        #region Members
        /// <summary>
        /// Integer and date fields start at their defaults. A zero ID adds no filter, and because
        /// nothing is less than DateTime.MinValue, unset dates add no date filter.
        /// </summary>
        private PostedFilterEnum _postedFilter;
        private DocumentTypeFilterEnmu _documentTypeFilter;
        private DocumentDateFilterTypeEnum _documentDateTypeFilter;
        private bool _includeNominal;
        private bool _includeDepartment;
        private bool _includeTax;
        private int _supplierInvoiceID;
        private string _documentNumber;
        private DateTime _dateFrom;
        private DateTime _dateTo;
        #endregion

        #region Properties
        public PostedFilterEnum PostedFilter
        {
            get { return _postedFilter; }
            set { _postedFilter = value; }
        }
        public DocumentTypeFilterEnmu DocumentTypeFilter
        {
            get { return _documentTypeFilter; }
            set { _documentTypeFilter = value; }
        }
        public DocumentDateFilterTypeEnum DocumentDateTypeFilter
        {
            get { return _documentDateTypeFilter; }
            set { _documentDateTypeFilter = value; }
        }
        public bool IncludeNominal
        {
            get { return _includeNominal; }
            set { _includeNominal = value; }
        }
        public bool IncludeDepartment
        {
            get { return _includeDepartment; }
            set { _includeDepartment = value; }
        }
        public bool IncludeTax
        {
            get { return _includeTax; }
            set { _includeTax = value; }
        }
        public int SupplierInvoiceID
        {
            get { return _supplierInvoiceID; }
            set { _supplierInvoiceID = value; }
        }
        public string DocumentNumber
        {
            get { return _documentNumber; }
            set { _documentNumber = value; }
        }
        public DateTime DateFrom
        {
            get { return _dateFrom; }
            set { _dateFrom = value; }
        }
        public DateTime DateTo
        {
            get { return _dateTo; }
            set { _dateTo = value; }
        }
        #endregion

        #region Constructor
        public DrillDownQueryEngine()
        {
            // By default the totals are grouped by nominal, department and tax columns.
            _includeNominal = true;
            _includeDepartment = true;
            _includeTax = true;
        }
        #endregion

        #region Methods

        #region Execute Query
        public DataTable ExecuteQuery()
        {
            // The query text is rebuilt on each call from the current property values, so property
            // changes take effect on the next execution.
            return Obtaza.PrideLia.ComponentManager.ExecuteScriptAndReturnTable(BuildSQLQuery());
        }
        #endregion

        #region Build SQL Query
        private string BuildSQLQuery()
        {
            // PostedOnly and PendingOnly each run a single ordered query. Any other value unions
            // the pending query, which has no order by, with the posted query, which does, so the
            // ordering applies to the combined result.
            if (_postedFilter == PostedFilterEnum.PostedOnly)
            {
                return BuildSQLQuery(true, true);
            }
            else if (_postedFilter == PostedFilterEnum.PendingOnly)
            {
                return BuildSQLQuery(false, true);
            }
            else
            {
                StringBuilder query = new StringBuilder();
                // Each half selects a different literal Posted value, 'False' or 'True', so
                // matching totals from the two tables stay as separate rows in the union.
                query.AppendLine(BuildSQLQuery(false, false));
                query.AppendLine("union");
                query.AppendLine(BuildSQLQuery(true, true));
                return query.ToString();
            }
        }

        /// <summary>
        /// The order matters: the filter segment begins with "and", so it must follow the where
        /// clause that the select segment ends with.
        /// </summary>
        private string BuildSQLQuery(bool posted, bool addOrderBy)
        {
            StringBuilder query = new StringBuilder();
            query.AppendLine(BuildSQLSegment_Select(posted));
            query.AppendLine(BuildSQLSegment_Filters());
            query.AppendLine(BuildSQLSegment_GroupBy());
            if (addOrderBy)
            {
                query.AppendLine(BuildSQLSegment_OrderBy());
            }
            return query.ToString();
        }

        private string BuildSQLSegment_Select(bool posted)
        {
            StringBuilder sqls = new StringBuilder();
            // The optional grouping columns come first in the fixed order nominal, department,
            // tax. Each one ends with ", " so the aggregate columns can follow directly.
            sqls.Append("select ");
            if (_includeNominal)
            {
                sqls.AppendFormat("c.{0}, c.{1}, ",
                    FCPendInvoiceCreditLine.FIELD_SageNominalCode,
                    FCPendInvoiceCreditLine.FIELD_SageNominalDescr);
            }
            if (_includeDepartment)
            {
                sqls.AppendFormat("c.{0}, ",
                    FCPendInvoiceCreditLine.FIELD_SageDepartment);
            }
            if (_includeTax)
            {
                sqls.AppendFormat("c.{0}, c.{1}, ",
                    FCPendInvoiceCreditLine.FIELD_SageTaxCode,
                    FCPendInvoiceCreditLine.FIELD_TaxRate);
            }
            // The bool is formatted as True or False into a quoted literal. The gross expression
            // sums tax and net without the c. prefix.
            sqls.AppendFormat("sum(c.{0}) as {0}, sum(c.{1}) as {1}, " +
                "(sum({0}) + sum({1})) as LineGrossValue, " +
                "'{2}' as Posted",
                FCPendInvoiceCreditLine.FIELD_LineTaxValue,
                FCPendInvoiceCreditLine.FIELD_LineNetValue,
                posted);
            sqls.AppendLine();
            // Implicit three-table join: a is the supplier invoice, b the header, c the line. The
            // header and line tables switch between pending and posted according to the flag.
            sqls.AppendLine(string.Format("from  {0} a, {1} b, {2} c",
                "[FCSupplierInvoice]",
                InvoiceCreditTable(posted),
                InvoiceCreditLineTable(posted)));
            sqls.AppendLine(string.Format("where a.{0}=b.{0} and b.{1}=c.{1}",
                FIELD_SupplierInvoiceID,
                FCPendInvoiceCreditLine.FIELD_InvoiceCreditID));
            return sqls.ToString();
        }

        private string BuildSQLSegment_Filters()
        {
            StringBuilder sqls = new StringBuilder();
            // A SupplierInvoiceID of 0 means every supplier invoice is included.
            if (_supplierInvoiceID != 0)
            {
                sqls.AppendLine(string.Format("and   a.{0}={1}",
                    FIELD_SupplierInvoiceID,
                    _supplierInvoiceID.ToString()));
            }
            // The type is decided by the sign of each line's net value, not by the header's type.
            // A line with net 0 counts as an invoice line. Any other filter value adds no
            // condition.
            switch (_documentTypeFilter)
            {
                case DocumentTypeFilterEnmu.InvoiceOnly:
                    sqls.AppendLine(string.Format("and c.{0}>=0", FCPendInvoiceCreditLine.FIELD_LineNetValue));
                    break;
                case DocumentTypeFilterEnmu.CreditNoteOnly:
                    sqls.AppendLine(string.Format("and c.{0}<0", FCPendInvoiceCreditLine.FIELD_LineNetValue));
                    break;
            }
            // The DocumentDate filter type checks the header's date (b). Any other value checks
            // the supplier invoice's date (a).
            if (_documentDateTypeFilter == DocumentDateFilterTypeEnum.DocumentDate)
            {
                // Both dates set gives an inclusive between. Only one set gives >= or <=. Neither
                // set adds nothing. Dates are written month/day/year with the invariant culture,
                // whatever the machine's culture.
                if (_dateFrom > MyDateTime.MinValue && _dateTo > MyDateTime.MinValue)
                {
                    sqls.AppendLine(string.Format("and b.{0} between #{1}# and #{2}#",
                            "DocumentDate",
                            _dateFrom.ToString("MM/dd/yyyy", CultureInfo.InvariantCulture),
                            _dateTo.ToString("MM/dd/yyyy", CultureInfo.InvariantCulture)));
                }
                else if (_dateFrom > MyDateTime.MinValue)
                {
                    sqls.AppendLine(string.Format("and b.{0} >= #{1}# ",
                            "DocumentDate",
                            _dateFrom.ToString("MM/dd/yyyy", CultureInfo.InvariantCulture)));
                }
                else if (_dateTo > MyDateTime.MinValue)
                {
                    sqls.AppendLine(string.Format("and b.{0} <= #{1}# ",
                            "DocumentDate",
                            _dateTo.ToString("MM/dd/yyyy", CultureInfo.InvariantCulture)));
                }
            }
            else
            {
                if (_dateFrom > MyDateTime.MinValue && _dateTo > MyDateTime.MinValue)
                {
                    sqls.AppendLine(string.Format("and a.{0} between #{1}# and #{2}#",
                            "DocumentDate",
                            _dateFrom.ToString("MM/dd/yyyy", CultureInfo.InvariantCulture),
                            _dateTo.ToString("MM/dd/yyyy", CultureInfo.InvariantCulture)));
                }
                else if (_dateFrom > MyDateTime.MinValue)
                {
                    sqls.AppendLine(string.Format("and a.{0} >= #{1}# ",
                            "DocumentDate",
                            _dateFrom.ToString("MM/dd/yyyy", CultureInfo.InvariantCulture)));
                }
                else if (_dateTo > MyDateTime.MinValue)
                {
                    sqls.AppendLine(string.Format("and a.{0} <= #{1}# ",
                            "DocumentDate",
                            _dateTo.ToString("MM/dd/yyyy", CultureInfo.InvariantCulture)));
                }
            }
            return sqls.ToString();
        }

        private string BuildSQLSegment_GroupBy()
        {
            StringBuilder sqls = new StringBuilder();
            string fields = string.Empty;
            if (_includeNominal)
            {
                // Each part starts with a space and ends with ", ". The columns must mirror the
                // optional columns in BuildSQLSegment_Select, or the grouped select would name
                // ungrouped columns.
                fields = string.Format("{0} c.{1}, c.{2}, ", fields,
                    FCPendInvoiceCreditLine.FIELD_SageNominalCode,
                    FCPendInvoiceCreditLine.FIELD_SageNominalDescr);
            }
            if (_includeDepartment)
            {
                fields = string.Format("{0} c.{1}, ", fields,
                    FCPendInvoiceCreditLine.FIELD_SageDepartment);
            }
            if (_includeTax)
            {
                fields = string.Format("{0} c.{1}, c.{2}, ", fields,
                    FCPendInvoiceCreditLine.FIELD_SageTaxCode,
                    FCPendInvoiceCreditLine.FIELD_TaxRate);
            }
            // Trimming and then dropping the last character removes the trailing comma. For
            // example, " c.X, " becomes "c.X," and then "c.X". With no columns included, no group
            // by is emitted and the sums cover all matching rows.
            if (!string.IsNullOrEmpty(fields))
            {
                fields = fields.Trim().Substring(0, fields.Trim().Length - 1);
                sqls.AppendLine(string.Format("group by {0}", fields));
            }
            return sqls.ToString();
        }

        private string BuildSQLSegment_OrderBy()
        {
            StringBuilder sqls = new StringBuilder();
            string fields = string.Empty;
            // The results are ordered by nominal code, department and tax rate only; the nominal
            // description and tax code are left out of the ordering.
            if (_includeNominal)
            {
                fields = string.Format("{0} c.{1}, ", fields,
                    FCPendInvoiceCreditLine.FIELD_SageNominalCode);
            }
            if (_includeDepartment)
            {
                fields = string.Format("{0} c.{1}, ", fields,
                    FCPendInvoiceCreditLine.FIELD_SageDepartment);
            }
            if (_includeTax)
            {
                fields = string.Format("{0} c.{1}, ", fields,
                    FCPendInvoiceCreditLine.FIELD_TaxRate);
            }
            if (!string.IsNullOrEmpty(fields))
            {
                fields = fields.Trim().Substring(0, fields.Trim().Length - 1);
                sqls.AppendLine(string.Format("order by {0}", fields));
            }
            return sqls.ToString();
        }

        /// <summary>
        /// Posted queries read the posted header table; pending queries read the pending one.
        /// </summary>
        private string InvoiceCreditTable(bool posted)
        {
            if (posted)
            {
                return "[FCPostInvoiceCredit]";
            }
            else
            {
                return "[FCPendInvoiceCredit]";
            }
        }

        /// <summary>
        /// Chooses the line table that matches the header table picked by InvoiceCreditTable.
        /// </summary>
        private string InvoiceCreditLineTable(bool posted)
        {
            if (posted)
            {
                return "[FCPostInvoiceCreditLine]";
            }
            else
            {
                return "[FCPendInvoiceCreditLine]";
            }
        }
        #endregion

        #region Get Document Drill Down
        /// <summary>
        /// Always groups by all five nominal, department and tax columns for a single
        /// InvoiceCreditID. A null document gives ID "0".
        /// </summary>
        public static DataTable GetDocumentDrillDown(IDocument document)
        {
            string invoiceCreditID = "0";
            if (document != null) invoiceCreditID = document.InvoiceCreditID.ToString(); 
            string sqls = "select {0}, {1}, {2}, {3}, {4}, " +
                    "sum({5}) as {5}, sum({6}) as {6}, (sum({5}) + sum({6})) as LineGrossValue, " +
                    "'False' as Posted  " +
                    "from {7} where {8}={9} " +
                    "group by {0}, {1}, {2}, {3}, {4}";
            sqls = string.Format(sqls,
                FCPendInvoiceCreditLine.FIELD_SageNominalCode,
                FCPendInvoiceCreditLine.FIELD_SageNominalDescr,
                FCPendInvoiceCreditLine.FIELD_SageDepartment,
                FCPendInvoiceCreditLine.FIELD_SageTaxCode,
                FCPendInvoiceCreditLine.FIELD_TaxRate,
                FCPendInvoiceCreditLine.FIELD_LineNetValue,
                FCPendInvoiceCreditLine.FIELD_LineTaxValue,
                "[FCPendInvoiceCreditLine]",
                FCPendInvoiceCreditLine.FIELD_InvoiceCreditID,
                invoiceCreditID);
            // The exact runtime type is compared, so only FCPostInvoiceCredit itself, and not a
            // subclass, switches the text to the posted line table and a 'True' Posted value.
            if (document != null && document.GetType() == typeof(FCPostInvoiceCredit))
            {
                sqls = sqls.Replace("[FCPendInvoiceCreditLine]", "[FCPostInvoiceCreditLine]");
                sqls = sqls.Replace("'False' as Posted", "'True' as Posted");
            }
            return Obtaza.PrideLia.ComponentManager.ExecuteScriptAndReturnTable(sqls);
        }
        #endregion

        #region Creating Scripts
        /// <summary>
        /// Copies the matching pending headers into the posted table, adding the posting's ID as an
        /// extra column. There is no column list, so the posted table's columns must line up by
        /// position with the pending header's columns followed by SupplierInvoicePostingID.
        /// </summary>
        public static string PostDocumentHeaderCreateScript(
            FCSupplierInvoicePosting posting, DateTime _dateFrom, DateTime _dateTo)
        {
            StringBuilder sqls = new StringBuilder();
            sqls.AppendLine(string.Format("insert into   {0}", "[FCPostInvoiceCredit]"));
            sqls.AppendLine(string.Format("select    *, {0} as {1} ", posting.SupplierInvoicePostingID, "SupplierInvoicePostingID"));
            sqls.AppendLine(string.Format("from      {0} ", "[FCPendInvoiceCredit]"));
            sqls.AppendLine(string.Format("where     {0} = {1}", FIELD_SupplierInvoiceID, posting.SupplierInvoiceID));
            sqls.AppendLine(string.Format("and       {0} = {1}", "DocumentTypeID", posting.DocumentTypeID));
            // The posting selects headers by supplier invoice, document type and an inclusive date
            // range on the header's DocumentDate.
            sqls.AppendLine(string.Format("and       {0} between #{1}# and #{2}# ", "DocumentDate", _dateFrom.ToString("MM/dd/yyyy", CultureInfo.InvariantCulture), _dateTo.ToString("MM/dd/yyyy", CultureInfo.InvariantCulture)));
            return sqls.ToString();
        }

        /// <summary>
        /// Removes the same headers that PostDocumentHeaderCreateScript copies. The line scripts
        /// find their lines by joining to these pending headers, so they must run before this
        /// delete.
        /// </summary>
        public static string DeleteDocumentHeaderCreateScript(
            FCSupplierInvoicePosting posting, DateTime _dateFrom, DateTime _dateTo)
        {
            StringBuilder sqls = new StringBuilder();
            sqls.AppendLine(string.Format("delete    * "));
            sqls.AppendLine(string.Format("from      {0} ", "[FCPendInvoiceCredit]"));
            sqls.AppendLine(string.Format("where     {0} = {1}", FIELD_SupplierInvoiceID, posting.SupplierInvoiceID));
            sqls.AppendLine(string.Format("and       {0} = {1}", "DocumentTypeID", posting.DocumentTypeID));
            sqls.AppendLine(string.Format("and       {0} between #{1}# and #{2}# ", "DocumentDate", _dateFrom.ToString("MM/dd/yyyy", CultureInfo.InvariantCulture), _dateTo.ToString("MM/dd/yyyy", CultureInfo.InvariantCulture)));
            return sqls.ToString();
        }

        /// <summary>
        /// Copies every column of each line whose pending header matches the posting's filters.
        /// There is no column list, so the posted line table must match the pending line table's
        /// column order.
        /// </summary>
        public static string PostDocumentLineCreateScript(
            FCSupplierInvoicePosting posting, DateTime _dateFrom, DateTime _dateTo)
        {
            StringBuilder sqls = new StringBuilder();
            sqls.AppendLine(string.Format("insert into   {0}", "[FCPostInvoiceCreditLine]"));
            sqls.AppendLine(string.Format("select    b.*"));
            sqls.AppendLine(string.Format("from      {0} a, {1} b", "[FCPendInvoiceCredit]", "[FCPendInvoiceCreditLine]"));
            sqls.AppendLine(string.Format("where     a.{0} = b.{0}", FCPendInvoiceCreditLine.FIELD_InvoiceCreditID));
            sqls.AppendLine(string.Format("and       a.{0} = {1}", FIELD_SupplierInvoiceID, posting.SupplierInvoiceID));
            sqls.AppendLine(string.Format("and       a.{0} = {1}", "DocumentTypeID", posting.DocumentTypeID));
            sqls.AppendLine(string.Format("and       a.{0} between #{1}# and #{2}# ", "DocumentDate", _dateFrom.ToString("MM/dd/yyyy", CultureInfo.InvariantCulture), _dateTo.ToString("MM/dd/yyyy", CultureInfo.InvariantCulture)));
            return sqls.ToString();
        }

        /// <summary>
        /// Deletes the same lines that PostDocumentLineCreateScript copies, using the same join and
        /// filters on the pending header.
        /// </summary>
        public static string DeleteDocumentLineCreateScript(
            FCSupplierInvoicePosting posting, DateTime _dateFrom, DateTime _dateTo)
        {
            StringBuilder sqls = new StringBuilder();
            sqls.AppendLine(string.Format("delete    b.*"));
            sqls.AppendLine(string.Format("from      {0} a, {1} b", "[FCPendInvoiceCredit]", "[FCPendInvoiceCreditLine]"));
            sqls.AppendLine(string.Format("where     a.{0} = b.{0}", FCPendInvoiceCreditLine.FIELD_InvoiceCreditID));
            sqls.AppendLine(string.Format("and       a.{0} = {1}", FIELD_SupplierInvoiceID, posting.SupplierInvoiceID));
            sqls.AppendLine(string.Format("and       a.{0} = {1}", "DocumentTypeID", posting.DocumentTypeID));
            sqls.AppendLine(string.Format("and       a.{0} between #{1}# and #{2}# ", "DocumentDate", _dateFrom.ToString("MM/dd/yyyy", CultureInfo.InvariantCulture), _dateTo.ToString("MM/dd/yyyy", CultureInfo.InvariantCulture)));
            return sqls.ToString();
        }
        #endregion

        #endregion
    }
}
