// Stands in for the SDO COM library of Sage 50 Accounts v28 (SageDataObject280): the data objects that
// read one ledger table of the company database record by record (Find, Read, MoveFirst, MoveNext),
// their fields being the table's columns.
using System;
using System.Data;
using System.Data.Odbc;
using System.Linq;

namespace SageDataObject280
{
    /// <summary>
    /// A cursor over one table of the company data, ordered by its key field. Each Find, Read,
    /// MoveFirst and Open reads the table afresh; the fields hold the current record.
    /// </summary>
    public abstract class SDORecord
    {
        #region Fields
        private readonly WorkSpace _workSpace;
        private readonly string _table;
        private readonly string _keyField;
        private readonly Fields _fields;
        private DataTable _rows;
        private int _position = -1;
        #endregion

        internal SDORecord(WorkSpace workSpace, string table, string keyField)
        {
            _workSpace = workSpace;
            _table = table;
            _keyField = keyField;
            Load();
            _fields = new Fields(_rows.Columns.Cast<DataColumn>().Select(c => c.ColumnName));
        }

        internal WorkSpace WorkSpace
        {
            get { return _workSpace; }
        }

        #region Properties
        public Fields Fields
        {
            get { return _fields; }
        }

        /// <summary>The number of records in the table.</summary>
        public int Count
        {
            get { return _rows.Rows.Count; }
        }
        #endregion

        #region Methods
        /// <summary>
        /// Goes to the record whose key field equals the value put in it (any case), or with
        /// <paramref name="partial"/> starts with it; an empty key finds the first record.
        /// </summary>
        public bool Find(bool partial)
        {
            string key = _fields.Text(_keyField);
            Load();
            for (int i = 0; i < _rows.Rows.Count; i++)
            {
                string value = Convert.ToString(_rows.Rows[i][_keyField]).Trim();
                if ((partial || key.Length == 0) ? value.StartsWith(key, StringComparison.OrdinalIgnoreCase)
                                                 : string.Equals(value, key, StringComparison.OrdinalIgnoreCase))
                    return MoveTo(i);
            }
            return false;
        }

        /// <summary>Goes to record number <paramref name="recordNumber"/>; false with empty fields if there is none.</summary>
        public bool Read(int recordNumber)
        {
            Load();
            for (int i = 0; i < _rows.Rows.Count; i++)
            {
                if (Convert.ToInt32(_rows.Rows[i][_keyField]) == recordNumber)
                    return MoveTo(i);
            }
            foreach (DataColumn column in _rows.Columns)
                _fields[column.ColumnName].Value = column.DataType == typeof(string) ? (object)string.Empty : 0;
            return false;
        }

        public bool MoveFirst()
        {
            Load();
            return MoveTo(0);
        }

        public bool MoveNext()
        {
            return MoveTo(_position + 1);
        }

        /// <summary>Reads the table afresh; the next MoveNext goes to its first record.</summary>
        internal void Load()
        {
            DataTable rows = new DataTable();
            using (OdbcDataAdapter adapter = new OdbcDataAdapter(string.Format("SELECT * FROM {0} ORDER BY {1}", _table, _keyField), _workSpace.Connection))
                adapter.Fill(rows);
            _rows = rows;
            _position = -1;
        }

        private bool MoveTo(int position)
        {
            if (position >= _rows.Rows.Count)
                return false;
            _position = position;
            foreach (DataColumn column in _rows.Columns)
                _fields[column.ColumnName].Value = _rows.Rows[position][column];
            return true;
        }
        #endregion
    }

    /// <summary>Logins and their rights per area (4 = full access), read after Open with MoveNext.</summary>
    public class AccessData : SDORecord
    {
        internal AccessData(WorkSpace workSpace) : base(workSpace, "access", "name") { }

        public void Open(OpenMode mode)
        {
            Load();
        }

        public void Close()
        {
        }
    }

    /// <summary>Bank accounts (ACCOUNT_REF is their nominal code).</summary>
    public class BankRecord : SDORecord
    {
        internal BankRecord(WorkSpace workSpace) : base(workSpace, "bank", "account_ref") { }
    }

    /// <summary>Departments; the record number is the department number (DEPT_REF).</summary>
    public class DepartmentData : SDORecord
    {
        internal DepartmentData(WorkSpace workSpace) : base(workSpace, "department", "dept_ref") { }
    }

    /// <summary>Customer accounts.</summary>
    public class SalesRecord : SDORecord
    {
        internal SalesRecord(WorkSpace workSpace) : base(workSpace, "sales_ledger", "account_ref") { }
    }

    /// <summary>Supplier accounts.</summary>
    public class PurchaseRecord : SDORecord
    {
        internal PurchaseRecord(WorkSpace workSpace) : base(workSpace, "purchase_ledger", "account_ref") { }
    }

    /// <summary>The company settings, record 1 (FINYEAR_YEAR, FINYEAR_MONTH, BUDGETING_TYPE).</summary>
    public class SetupData : SDORecord
    {
        internal SetupData(WorkSpace workSpace) : base(workSpace, "setup", "record_number") { }
    }

    /// <summary>VAT codes; the record number is the code's number (1 for T1), with DESCRIPTION and RATE (percent).</summary>
    public class TaxCodeData : SDORecord
    {
        internal TaxCodeData(WorkSpace workSpace) : base(workSpace, "tax_code", "tax_code") { }
    }

    /// <summary>Nominal codes with their balances (BALANCE, BALANCE_BF, BALANCE_MTH1..12, PRIOR_YR_MTH1..12, BALANCE_FUTURE).</summary>
    public class NominalRecord : SDORecord
    {
        internal NominalRecord(WorkSpace workSpace) : base(workSpace, "nominal_record", "account_ref") { }

        /// <summary>The kind of control account (0 = a plain nominal code, 10 = bank ...).</summary>
        public short ControlType
        {
            get { return Convert.ToInt16(Fields["CONTROL_TYPE"].Value); }
        }

        /// <summary>
        /// The budget of the current nominal code, all departments, for period <paramref name="period"/>
        /// (0 = the first month) of financial year <paramref name="year"/>.
        /// </summary>
        public double GetBudget(short period, short year)
        {
            return Convert.ToDouble(WorkSpace.Scalar(
                "SELECT coalesce(sum(budget), 0) FROM budget WHERE account_ref = ? AND year = ? AND period = ?",
                null, Fields.Text("ACCOUNT_REF"), (int)year, period + 1));
        }
    }
}
