// Stands in for the SDO COM library of Sage 50 Accounts v28 (SageDataObject280): posting of a sales or
// purchase invoice, credit note, receipt or payment into the audit trail of the company database.
using System;
using System.Collections.Generic;
using System.Data.Odbc;

namespace SageDataObject280
{
    /// <summary>
    /// The header of a posting: TYPE (SI, SC, SR, SA for customers; PI, PC, PP, PA for suppliers),
    /// ACCOUNT_REF, DATE, POSTED_DATE, INV_REF, DETAILS, BANK_CODE (receipts and payments), CURRENCY.
    /// </summary>
    public class HeaderData
    {
        private readonly Fields _fields = new Fields(new[] { "TYPE", "ACCOUNT_REF", "DATE", "POSTED_DATE", "INV_REF", "DETAILS", "BANK_CODE", "CURRENCY" });

        public Fields Fields
        {
            get { return _fields; }
        }
    }

    /// <summary>
    /// One analysis line of a posting: TYPE, NOMINAL_CODE (a receipt's or payment's defaults to the
    /// header's BANK_CODE), DEPT_NUMBER, TAX_CODE (9 or "T9"), NET_AMOUNT, TAX_AMOUNT, DATE,
    /// INTERNAL_REF, DETAILS.
    /// </summary>
    public class SplitData
    {
        private readonly Fields _fields = new Fields(new[] { "TYPE", "NOMINAL_CODE", "DEPT_NUMBER", "TAX_CODE", "NET_AMOUNT", "TAX_AMOUNT", "DATE", "INTERNAL_REF", "DETAILS" });

        public Fields Fields
        {
            get { return _fields; }
        }
    }

    /// <summary>The analysis lines of a posting.</summary>
    public class SplitDataCollection
    {
        private readonly List<SplitData> _items = new List<SplitData>();

        internal List<SplitData> List
        {
            get { return _items; }
        }

        /// <summary>Adds an empty line and returns it.</summary>
        public SplitData Add()
        {
            SplitData item = new SplitData();
            _items.Add(item);
            return item;
        }
    }

    /// <summary>A posting: fill Header and Items, then Update writes it to the audit trail.</summary>
    public class TransactionPost
    {
        #region Fields
        private static readonly string[] _customerTypes = { "SI", "SC", "SR", "SA", "SP" };
        private static readonly string[] _supplierTypes = { "PI", "PC", "PP", "PA" };
        private readonly WorkSpace _workSpace;
        private readonly HeaderData _header = new HeaderData();
        private readonly SplitDataCollection _items = new SplitDataCollection();
        private int _postingNumber;
        #endregion

        internal TransactionPost(WorkSpace workSpace)
        {
            _workSpace = workSpace;
        }

        #region Properties
        public HeaderData Header
        {
            get { return _header; }
        }

        public SplitDataCollection Items
        {
            get { return _items; }
        }

        /// <summary>The number of the audit header the last successful Update wrote.</summary>
        public int PostingNumber
        {
            get { return _postingNumber; }
        }
        #endregion

        #region Methods
        /// <summary>
        /// Checks the posting against the ledgers and writes its audit header and splits in one
        /// database transaction. False, with the reason in the engine's LastError, when refused.
        /// </summary>
        public bool Update()
        {
            try
            {
                Fields header = _header.Fields;
                string type = header.Text("TYPE").ToUpper();
                bool isCustomer = Array.IndexOf(_customerTypes, type) >= 0;
                if (!isCustomer && Array.IndexOf(_supplierTypes, type) < 0)
                    throw new Exception(string.Format("Transaction TYPE '{0}' is not SI, SC, SR, SA, SP, PI, PC, PP or PA.", type));
                string account = header.Text("ACCOUNT_REF").ToUpper();
                if (Lookup(isCustomer ? "sales_ledger" : "purchase_ledger", "account_ref", account, "name") == null)
                    throw new Exception(string.Format("Account reference '{0}' does not exist.", account));
                bool isMoney = type[1] == 'R' || type[1] == 'A' || type[1] == 'P';
                string bank = header.Text("BANK_CODE").ToUpper();
                if (isMoney && Lookup("bank", "account_ref", bank, "name") == null)
                    throw new Exception(string.Format("Bank account '{0}' does not exist.", bank));
                if (_items.List.Count == 0)
                    throw new Exception("The posting has no splits.");
                DateTime date = Convert.ToDateTime(header.Item("DATE").Value);
                object postedDate = header.Item("POSTED_DATE").Value ?? date;

                // Each split checked and completed: nominal code, department (with its name), tax code.
                List<object[]> splits = new List<object[]>();
                decimal net = 0, tax = 0;
                foreach (SplitData item in _items.List)
                {
                    Fields split = item.Fields;
                    string nominal = split.Text("NOMINAL_CODE").ToUpper();
                    if (nominal.Length == 0 && isMoney)
                        nominal = bank;
                    if (Lookup("nominal_ledger", "account_ref", nominal, "name") == null)
                        throw new Exception(string.Format("Nominal code '{0}' does not exist.", nominal));
                    string deptText = split.Text("DEPT_NUMBER");
                    int dept = deptText.Length == 0 ? 0 : Convert.ToInt32(deptText);
                    object deptName = Lookup("department", "dept_ref", dept, "name");
                    if (deptName == null)
                        throw new Exception(string.Format("Department {0} does not exist.", dept));
                    string taxText = split.Text("TAX_CODE").ToUpper().TrimStart('T');
                    int taxCode;
                    if (!int.TryParse(taxText, out taxCode) || Lookup("tax_code", "tax_code", taxCode, "rate") == null)
                        throw new Exception(string.Format("Tax code '{0}' does not exist.", split.Text("TAX_CODE")));
                    decimal splitNet = Convert.ToDecimal(split.Item("NET_AMOUNT").Value);
                    decimal splitTax = Convert.ToDecimal(split.Item("TAX_AMOUNT").Value);
                    net += splitNet;
                    tax += splitTax;
                    string splitType = split.Text("TYPE").ToUpper();
                    splits.Add(new object[] { splitType.Length == 0 ? type : splitType, split.Item("DATE").Value ?? date,
                        nominal, dept, deptName, "T" + taxCode, splitNet, splitTax, split.Text("INTERNAL_REF"), split.Text("DETAILS") });
                }

                OdbcTransaction transaction = _workSpace.Connection.BeginTransaction();
                try
                {
                    int postingNumber = Convert.ToInt32(_workSpace.Scalar(
                        "INSERT INTO audit_header (type, account_ref, date, posted_date, inv_ref, details, bank_code, currency, net_amount, tax_amount) " +
                        "VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?) RETURNING header_number", transaction,
                        type, account, date, postedDate, header.Text("INV_REF"), header.Text("DETAILS"), isMoney ? bank : string.Empty,
                        Convert.ToInt32(header.Item("CURRENCY").Value ?? 1), net, tax));
                    foreach (object[] split in splits)
                    {
                        object[] values = new object[split.Length + 1];
                        values[0] = postingNumber;
                        split.CopyTo(values, 1);
                        _workSpace.Scalar(
                            "INSERT INTO audit_split (header_number, type, date, nominal_code, dept_number, dept_name, tax_code, net_amount, tax_amount, internal_ref, details) " +
                            "VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)", transaction, values);
                    }
                    transaction.Commit();
                    _postingNumber = postingNumber;
                }
                catch
                {
                    transaction.Rollback();
                    throw;
                }
                return true;
            }
            catch (Exception ex)
            {
                _workSpace.Engine.SetLastError(ex.Message);
                return false;
            }
        }

        /// <summary>The <paramref name="column"/> of the row of <paramref name="table"/> whose key is <paramref name="key"/>, or null.</summary>
        private object Lookup(string table, string keyColumn, object key, string column)
        {
            return _workSpace.Scalar(string.Format("SELECT {0} FROM {1} WHERE {2} = ?", column, table, keyColumn), null, key);
        }
        #endregion
    }
}
