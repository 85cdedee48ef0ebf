/*
 * Reads records of the Sage company through one shared SDO workspace. On first use,
 * SageApplication creates the engine and a workspace connected to the shell's company path as the
 * shell's user, and every look-up here then creates its SDO object from that workspace. Bank,
 * customer, supplier and nominal records are found by ACCOUNT_REF through Find, while departments
 * and VAT codes are read by number. The list methods walk a table from MoveFirst until MoveNext
 * returns false, copying chosen fields into plain record objects.
 */
using System;
using System.Collections.Generic;
using Obtaza.SageLink.ObjectStore.NominalLedger;
using SageDataObject280;

namespace Obtaza.SageLine50
{
    /// <summary>
    /// Look-ups of the Sage company the shell is logged into, through the SDO workspace. Each Get*
    /// of one record throws when the code given does not exist.
    /// </summary>
    public static class MySage
    {
        #region Public Methods
        /// <summary>
        /// Each of these four wrappers only names the SDO object to create and the label for the
        /// error text, so a missing bank 1200 throws "Invalid Bank Account: 1200".
        /// </summary>
        public static BankRecord GetBank(string bankReference)
        {
            return Find<BankRecord>("BankRecord", bankReference, "Bank Account");
        }

        public static SalesRecord GetCustomerAccount(string accountReference)
        {
            return Find<SalesRecord>("SalesRecord", accountReference, "Customer Account");
        }

        public static PurchaseRecord GetSupplierAccount(string accountReference)
        {
            return Find<PurchaseRecord>("PurchaseRecord", accountReference, "Supplier Account");
        }

        public static NominalRecord GetNominalCode(string nominalCode)
        {
            return Find<NominalRecord>("NominalRecord", nominalCode, "Nominal Code");
        }

        /// <summary>The department of the number given as text (0-999).</summary>
        public static DepartmentData GetDepartment(string departmentCode)
        {
            int number;
            // Text that is not an integer, such as "12a" or null, throws here before any SDO
            // object is created. "007" parses to 7, and the int overload then checks it.
            if (!int.TryParse(departmentCode, out number))
                throw new Exception(string.Format("Invalid Department Code: {0}", departmentCode));
            return GetDepartment(number);
        }

        public static DepartmentData GetDepartment(int departmentNumber)
        {
            DepartmentData department = SageApplication.Line50.CreateObject("DepartmentData");
            // The range test comes first, so -1 or 1000 throws without calling Read, and a number
            // in range throws only when Read returns false. The message shows the parsed number,
            // so "007" is reported as 7.
            if (departmentNumber < 0 || departmentNumber > 999 || !department.Read(departmentNumber))
                throw new Exception(string.Format("Invalid Department Code: {0}", departmentNumber));
            return department;
        }

        public static List<DepartmentCodeRecord> GetDepartmentCodes()
        {
            List<DepartmentCodeRecord> records = new List<DepartmentCodeRecord>();
            DepartmentData department = SageApplication.Line50.CreateObject("DepartmentData");
            // MoveFirst returning false on an empty table gives an empty list. One department
            // object moves through the records, so its fields must be read before MoveNext.
            for (bool found = department.MoveFirst(); found; found = department.MoveNext())
            {
                // DEPT_REF fills both Number and Reference as it stands, untrimmed, while NAME is
                // trimmed.
                string number = department.Fields.Item("DEPT_REF").Value.ToString();
                records.Add(new DepartmentCodeRecord { Number = number, Reference = number, Name = department.Fields.Item("NAME").Value.ToString().Trim() });
            }
            return records;
        }

        public static List<NominalCodeRecord> GetNominalCodes()
        {
            List<NominalCodeRecord> records = new List<NominalCodeRecord>();
            NominalRecord nominal = SageApplication.Line50.CreateObject("NominalRecord");
            // Both ACCOUNT_REF and NAME are trimmed, so padded codes come back without trailing
            // spaces.
            for (bool found = nominal.MoveFirst(); found; found = nominal.MoveNext())
                records.Add(new NominalCodeRecord { Reference = nominal.Fields.Item("ACCOUNT_REF").Value.ToString().Trim(), Name = nominal.Fields.Item("NAME").Value.ToString().Trim() });
            return records;
        }

        /// <summary>The VAT codes as T0, T1 ... with their description and rate (percent).</summary>
        public static List<TaxCodeRecord> GetTaxCodes()
        {
            List<TaxCodeRecord> records = new List<TaxCodeRecord>();
            TaxCodeData taxCode = SageApplication.Line50.CreateObject("TaxCodeData");
            // Each code is "T" followed by the stored number, so TAX_CODE 1 becomes "T1", which
            // GetTaxRate accepts back.
            for (bool found = taxCode.MoveFirst(); found; found = taxCode.MoveNext())
                records.Add(new TaxCodeRecord { Code = "T" + taxCode.Fields.Item("TAX_CODE").Value, Description = taxCode.Fields.Item("DESCRIPTION").Value.ToString().Trim(), Rate = Convert.ToDecimal(taxCode.Fields.Item("RATE").Value) });
            return records;
        }

        /// <summary>The rate (percent) of a VAT code given as "T1" or "1".</summary>
        public static decimal GetTaxRate(string taxCode)
        {
            int number;
            TaxCodeData data = SageApplication.Line50.CreateObject("TaxCodeData");
            // A null code throws before Trim is reached because of the short-circuit. Trimming
            // spaces and then leading T or t lets "T1", " t1 " and "1" all read code 1, and
            // because TrimStart removes every leading T, "TT1" reads code 1 too.
            if (taxCode == null || !int.TryParse(taxCode.Trim().TrimStart('T', 't'), out number) || !data.Read(number))
                throw new Exception(string.Format("Invalid Tax Code: {0}", taxCode));
            return Convert.ToDecimal(data.Fields.Item("RATE").Value);
        }
        #endregion

        #region Private Methods
        private static T Find<T>(string objectName, string reference, string what) where T : SDORecord
        {
            // The cast takes on trust that objectName creates a T, and a mismatch would fail here
            // with InvalidCastException rather than with the Invalid message.
            T record = (T)SageApplication.Line50.CreateObject(objectName);
            record.Fields.Item("ACCOUNT_REF").Value = reference;
            // An empty or null reference throws without calling Find. Otherwise a false result
            // from Find throws with the label, e.g. "Invalid Nominal Code: 9999".
            if (string.IsNullOrEmpty(reference) || !record.Find(false))
                throw new Exception(string.Format("Invalid {0}: {1}", what, reference));
            return record;
        }
        #endregion

        /// <summary>
        /// The Sage session: the SDO workspace, logged into the shell's company as the shell's
        /// user at first use.
        /// </summary>
        public static class SageApplication
        {
            /// <summary>
            /// These fields last for the whole process and are shared by every caller of MySage.
            /// Nothing here disconnects or resets them.
            /// </summary>
            private static SDOEngine _engine;
            private static WorkSpace _workSpace;

            public static string SageUserName
            {
                // Read from the shell on every access and never cached here, so the workspace
                // connects as whoever the shell reports at that first use.
                get { return SageL50Shell.Core.Component.SageApplication.SageUserName; }
            }

            public static SDOEngine Line50SDOEngine
            {
                get
                {
                    if (_engine == null) _engine = new SDOEngine();
                    return _engine;
                }
            }

            public static WorkSpace Line50
            {
                get
                {
                    // The new workspace is stored only after Connect succeeds, so a failed
                    // connection throws now and the next access tries again with a fresh
                    // workspace, while the engine stays cached.
                    if (_workSpace == null)
                    {
                        WorkSpace workSpace = Line50SDOEngine.CreateWorkSpace();
                        // The message takes its detail from the engine's LastError after the
                        // failed Connect.
                        if (!workSpace.Connect(SageL50Shell.Core.Component.SageApplication.CompanyPath, SageUserName, string.Empty))
                            throw new Exception(string.Format("Unable to connect to Sage: {0}", Line50SDOEngine.LastError.Text));
                        _workSpace = workSpace;
                    }
                    return _workSpace;
                }
            }
        }
    }
}
