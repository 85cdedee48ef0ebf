/*
 * Holds a list of FCSupplierInvoice rows of type T, filled by SQL run through the base class's
 * PrepareTextCommand and ProcessReader. Load reads either every row in the default order or the
 * single row with one key. Delete removes a row directly in the database. AddNewCore hands out new
 * items already tied to the server and marked Added, so their own Update inserts them.
 */
using System;
using System.Data;
using System.Data.OleDb;
using Obtaza.CodeBase;
using Obtaza.Data.Core;

namespace Obtaza.PrideLia.Franchise.PersistentObjects
{
    public class PersistentFCSupplierInvoiceCollection<T> : OleDbBaseDataObjectCollection<T>
    {
        // The tables and columns the invoice collection's SQL names.
        public const string PK_NAME = PersistentFCSupplierInvoice.PK_NAME;
        public const string FIELD_DocumentDate = PersistentFCSupplierInvoice.FIELD_DocumentDate;
        public const string FIELD_DocumentNumber = PersistentFCSupplierInvoice.FIELD_DocumentNumber;
        public const string FIELD_FileName = PersistentFCSupplierInvoice.FIELD_FileName;
        public const string TABLE_FCSupplierInvoice = PersistentFCSupplierInvoice.TABLE_NAME;
        public const string TABLE_FCSupplierInvoicePosting = PersistentFCSupplierInvoicePosting.TABLE_NAME;
        public const string TABLE_FCPendInvoiceCredit = PersistentFCPendInvoiceCredit.TABLE_NAME;
        public const string TABLE_FCPendInvoiceCreditLine = PersistentFCPendInvoiceCreditLine.TABLE_NAME;
        public const string TABLE_FCPostInvoiceCredit = PersistentFCPostInvoiceCredit.TABLE_NAME;
        public const string TABLE_FCPostInvoiceCreditLine = PersistentFCPostInvoiceCreditLine.TABLE_NAME;
        public const string TABLE_FCQueryTransaction = PersistentFCQueryTransaction.TABLE_NAME;
        public const string TABLE_FCQueryTransactionLine = PersistentFCQueryTransactionLine.TABLE_NAME;

        #region Constructors

        public PersistentFCSupplierInvoiceCollection(OleDbServerConnection serverConnection) : base(serverConnection)
        {
            // Stored without brackets, unlike the invoice class's TABLE_NAME, and spliced directly
            // into every SELECT and DELETE here.
            _tableName = "FCSupplierInvoice";
        }

        #endregion

        public T First
        {
            get
            {
                // An empty collection yields default(T), which is null when T is a reference type.
                if (this.Items.Count == 0)
                    return default(T);
                else
                    return this.Items[0];
            }
        }

        public bool IsDirty
        {
            get
            {
                // Stops at the first item that reports IsDirty; an empty collection is not dirty.
                foreach (IOleDbPersistentObject dataObject in this)
                {
                    if ((dataObject as OleDbBaseDataObject).IsDirty)
                        return true;
                }
                return false;
            }
        }

        public bool Load()
        {
            OleDbDataReader reader = null;
            OleDbCommand cmd = null;
            // _defaultOrderBy is appended as it stands, so it has to be empty or a complete ORDER
            // BY clause. The ProcessReader result is returned directly, so unlike Load(int) this
            // overload never throws AvLoadFailedException.
            cmd = (OleDbCommand)base.PrepareTextCommand(String.Format("Select * From {0} {1}", this._tableName, _defaultOrderBy));
            reader = cmd.ExecuteReader();
            return base.ProcessReader(reader);
        }

        public bool Load(int supplierInvoiceID)
        {
            string strSQL = "Select * from {0} where {1}={2}";
            // With 42 this runs "Select * from FCSupplierInvoice where SupplierInvoiceID=42". When
            // nothing matches, ProcessDataReader either throws or returns false.
            strSQL = String.Format(strSQL, _tableName, PersistentFCSupplierInvoice.FIELD_SUPPLIERINVOICEID, supplierInvoiceID.ToString());
            OleDbCommand cmd =(OleDbCommand) base.PrepareTextCommand(strSQL);
            return this.ProcessDataReader(cmd.ExecuteReader());
        }

        public void Delete(int supplierInvoiceID)
        {
            string strSQL = "Delete from {0} where {1}={2}";
            // Runs straight against the database, so an item with this key that is already in the
            // collection stays in it.
            strSQL = String.Format(strSQL, _tableName, PersistentFCSupplierInvoice.FIELD_SUPPLIERINVOICEID, supplierInvoiceID.ToString());
            ((OleDbCommand)base.PrepareTextCommand(strSQL)).ExecuteNonQuery();
        }

        private bool ProcessDataReader(OleDbDataReader reader)
        {
            if (!base.ProcessReader(reader))
            {
                // _throwNoDataException decides whether an empty result counts as an error. When
                // it is true, an AvLoadFailedException naming the table is thrown; when it is
                // false, the method returns false.
                if (_throwNoDataException)
                    throw new AvLoadFailedException(_tableName);
                else
                    return false;
            }
            else
                return true;
        }

        protected override object AddNewCore()
        {
            IOleDbPersistentObject dataObject = (IOleDbPersistentObject)base.AddNewCore();
            // The new item receives this collection's server and the Added state. Its Update
            // therefore takes the INSERT path and fetches the new identity.
            dataObject.DBServer =  _server;
            dataObject.RowState = DataRowState.Added;
            return dataObject;
        }
    }
}
