using System.Linq;
using System.Data;
using System.Data.OleDb;
using Obtaza.Data.Core;

namespace Obtaza.PrideLia.PersistentObjects
{
    /// <summary>
    /// PersistentSysLoginCollection object
    /// generic class
    /// </summary>
    public class PersistentSysLoginCollection<T> : OleDbBaseDataObjectCollection<T>
    {
        //# Constructor
        public PersistentSysLoginCollection(Obtaza.Data.Core.OleDbServerConnection serverConnection)
            : base(serverConnection)
        {
            // Used unbracketed in the collection's SQL, while the object's delete uses the
            // bracketed TABLE_NAME.
            _tableName = "SysLogin";
        }

        //# Returns the first item of the collection, or the default value when it is empty.
        public T First
        {
            get
            {
                // An empty collection returns default(T), which is null for the login class.
                if (base.Items.Count == 0)
                    return default(T);
                else
                    return base.Items[0];
            }
        }

        /// <summary>
        /// This function will go through all the instance in the collection
        /// and see if any one of them is dirty or not
        /// </summary>
        public bool IsDirty
        {
            get
            {
                foreach (T entry in this)
                {
                    // Every item must derive from OleDbBaseDataObject, or this cast throws.
                    if (((OleDbBaseDataObject)(object)entry).IsDirty)
                        return true;
                }
                return false;
            }
        }

        /// <summary>
        /// Load method<br />
        /// This method will load all the records from the database
        /// </summary>
        public bool Load()
        {
            OleDbDataReader reader = null;
            // _defaultOrderBy is appended as raw text, so it must be either empty or a complete
            // ORDER BY clause.
            OleDbCommand cmd = (OleDbCommand)PrepareTextCommand(string.Format("Select * From {0} {1}", _tableName, _defaultOrderBy));
            reader = cmd.ExecuteReader();
            return ProcessReader(reader);
        }

        /// <summary>
        /// Load method
        /// </summary>
        /// <param name="loginID"></param>
        /// <returns>bool</returns>
        public bool Load(int loginID)
        {
            string selCmd = "Select * from {0} where {1}={2}";
            selCmd = string.Format(selCmd, _tableName, PersistentSysLogin.FIELD_LOGINID, loginID.ToString());
            OleDbCommand cmd = (OleDbCommand)PrepareTextCommand(selCmd);
            return ProcessDataReader(cmd.ExecuteReader());
        }

        /// <summary>
        /// Delete method
        /// </summary>
        /// <param name="loginID"></param>
        public void Delete(int loginID)
        {
            string delCmd = "Delete from {0} where {1}={2}";
            delCmd = string.Format(delCmd, _tableName, PersistentSysLogin.FIELD_LOGINID, loginID.ToString());
            OleDbCommand cmd = (OleDbCommand)PrepareTextCommand(delCmd);
            cmd.ExecuteNonQuery();
        }

        /// <summary>
        /// This method uses the OleDbDataReader to fill in the collection.
        /// A return bool value is coded here incase you need to check anything
        /// before the collection is loaded. 
        /// This method will call a ProcessReader method to populate the collection.
        /// </summary>
        /// <param name="reader"></param>
        /// <returns>bool</returns>
        private bool ProcessDataReader(OleDbDataReader reader)
        {
            // An empty result either throws AvLoadFailedException or returns false, depending on
            // _throwNoDataException.
            if (!ProcessReader(reader))
            {
                if (_throwNoDataException)
                {
                    throw new AvLoadFailedException(_tableName);
                }
                else
                    return false;
            }
            return true;
        }

        protected override object AddNewCore()
        {
            // New items share the collection's server connection and start as Added, so their
            // first Update inserts them.
            IOleDbPersistentObject item = (IOleDbPersistentObject)base.AddNewCore();
            item.DBServer = _server;
            item.RowState = DataRowState.Added;
            return item;
        }


    }
}
