namespace Obtaza.PrideLia.Franchise.PersistentObjects
{
    using System;
    using System.Data;
    using System.Data.OleDb;
    using System.Collections.Generic;
    using Obtaza.CodeBase;
    using Obtaza.Data.Core;

    // Table: [FCSupplierInvoicePosting]
    public class PersistentFCSupplierInvoicePosting : OleDbBaseDataObject
    {
        public const string TABLE_NAME = "[FCSupplierInvoicePosting]";
        public const string FIELD_SUPPLIERINVOICEPOSTINGID = "SupplierInvoicePostingID";
        public const string FIELD_SUPPLIERINVOICEID = "SupplierInvoiceID";
        public const string FIELD_DOCUMENTTYPEID = "DocumentTypeID";
        public const string FIELD_DOCUMENTDATE = "DocumentDate";
        public const string FIELD_POSTEDNETVALUE = "PostedNetValue";
        public const string FIELD_POSTEDTAXVALUE = "PostedTaxValue";
        public const string FIELD_POSTEDBY = "PostedBy";
        public const string FIELD_POSTEDON = "PostedOn";
        public const string FIELD_POSTEDURN = "PostedURN";
        public const string FIELD_POSTINGERROR = "PostingError";

        // The names the business objects read: TableName, PK_NAME and the FIELD_ names they use.
        public const string TableName = TABLE_NAME;
        public const string PK_NAME = FIELD_SUPPLIERINVOICEPOSTINGID;

        protected DataField _supplierInvoicePostingID = new DataField(FIELD_SUPPLIERINVOICEPOSTINGID, typeof(System.Int32), true);
        protected DataField _supplierInvoiceID = new DataField(FIELD_SUPPLIERINVOICEID, typeof(System.Int32), false);
        protected DataField _documentTypeID = new DataField(FIELD_DOCUMENTTYPEID, typeof(System.Int32), false);
        protected DataField _documentDate = new DataField(FIELD_DOCUMENTDATE, typeof(System.DateTime), false);
        protected DataField _postedNetValue = new DataField(FIELD_POSTEDNETVALUE, typeof(System.Double), false);
        protected DataField _postedTaxValue = new DataField(FIELD_POSTEDTAXVALUE, typeof(System.Double), false);
        protected DataField _postedBy = new DataField(FIELD_POSTEDBY, typeof(System.String), false);
        protected DataField _postedOn = new DataField(FIELD_POSTEDON, typeof(System.DateTime), false);
        protected DataField _postedURN = new DataField(FIELD_POSTEDURN, typeof(System.Int32), false);
        protected DataField _postingError = new DataField(FIELD_POSTINGERROR, typeof(System.String), false);


        public PersistentFCSupplierInvoicePosting() : base()
        {
            // Fields must be in the collection before SetDefaults runs, and ValidateField walks
            // this same collection.
            InitializeDataFieldCollection();
            SetDefaults();
        }

        ///<summary>
        ///The SupplierInvoicePostingID property is the unique identifier of the PersistentFCSupplierInvoicePosting object and represents the 
        ///primary key field in the underlying database table which supports this persistent object.
        ///</summary>
        public System.Int32 SupplierInvoicePostingID
        {
            get { return Convert.ToInt32(_supplierInvoicePostingID.CurrentValue); }
            set
            {
                // Only a real change marks the row Modified, but IsDirty is set on every
                // assignment, even the same value.
                if (Convert.ToInt32(_supplierInvoicePostingID.CurrentValue) != value) { DataStateChanged(DataRowState.Modified,FIELD_SUPPLIERINVOICEPOSTINGID); }
                _supplierInvoicePostingID.CurrentValue = Convert.ToInt32(value);
                _supplierInvoicePostingID.IsDirty = true;
            }
        }

        ///<summary>
        ///The SupplierInvoiceID property maps to the 'SupplierInvoiceID' column in the database.
        ///</summary>
        public System.Int32 SupplierInvoiceID
        {
            get { return Convert.ToInt32(_supplierInvoiceID.CurrentValue); }
            set
            {
                if (Convert.ToInt32(_supplierInvoiceID.CurrentValue) != value) { DataStateChanged(DataRowState.Modified,FIELD_SUPPLIERINVOICEID); }
                _supplierInvoiceID.CurrentValue = Convert.ToInt32(value);
                _supplierInvoiceID.IsDirty = true;
            }
        }

        ///<summary>
        ///The DocumentTypeID property maps to the 'DocumentTypeID' column in the database.
        ///</summary>
        public System.Int32 DocumentTypeID
        {
            get { return Convert.ToInt32(_documentTypeID.CurrentValue); }
            set
            {
                if (Convert.ToInt32(_documentTypeID.CurrentValue) != value) { DataStateChanged(DataRowState.Modified,FIELD_DOCUMENTTYPEID); }
                _documentTypeID.CurrentValue = Convert.ToInt32(value);
                _documentTypeID.IsDirty = true;
            }
        }

        ///<summary>
        ///The DocumentDate property maps to the 'DocumentDate' column in the database.
        ///</summary>
        public System.DateTime DocumentDate
        {
            get { return Convert.ToDateTime(_documentDate.CurrentValue); }
            set
            {
                if (Convert.ToDateTime(_documentDate.CurrentValue) != value) { DataStateChanged(DataRowState.Modified,FIELD_DOCUMENTDATE); }
                _documentDate.CurrentValue = Convert.ToDateTime(value);
                _documentDate.IsDirty = true;
            }
        }

        ///<summary>
        ///The PostedNetValue property maps to the 'PostedNetValue' column in the database.
        ///</summary>
        public System.Double PostedNetValue
        {
            get { return Convert.ToDouble(_postedNetValue.CurrentValue); }
            set
            {
                if (Convert.ToDouble(_postedNetValue.CurrentValue) != value) { DataStateChanged(DataRowState.Modified,FIELD_POSTEDNETVALUE); }
                _postedNetValue.CurrentValue = Convert.ToDouble(value);
                _postedNetValue.IsDirty = true;
            }
        }

        ///<summary>
        ///The PostedTaxValue property maps to the 'PostedTaxValue' column in the database.
        ///</summary>
        public System.Double PostedTaxValue
        {
            get { return Convert.ToDouble(_postedTaxValue.CurrentValue); }
            set
            {
                if (Convert.ToDouble(_postedTaxValue.CurrentValue) != value) { DataStateChanged(DataRowState.Modified,FIELD_POSTEDTAXVALUE); }
                _postedTaxValue.CurrentValue = Convert.ToDouble(value);
                _postedTaxValue.IsDirty = true;
            }
        }

        ///<summary>
        ///The PostedBy property maps to the 'PostedBy' column in the database.
        ///</summary>
        public System.String PostedBy
        {
            get { return Convert.ToString(_postedBy.CurrentValue); }
            set
            {
                if (Convert.ToString(_postedBy.CurrentValue) != value) { DataStateChanged(DataRowState.Modified,FIELD_POSTEDBY); }
                _postedBy.CurrentValue = Convert.ToString(value);
                _postedBy.IsDirty = true;
            }
        }

        ///<summary>
        ///The PostedOn property maps to the 'PostedOn' column in the database.
        ///</summary>
        public System.DateTime PostedOn
        {
            get { return Convert.ToDateTime(_postedOn.CurrentValue); }
            set
            {
                if (Convert.ToDateTime(_postedOn.CurrentValue) != value) { DataStateChanged(DataRowState.Modified,FIELD_POSTEDON); }
                _postedOn.CurrentValue = Convert.ToDateTime(value);
                _postedOn.IsDirty = true;
            }
        }

        ///<summary>
        ///The PostedURN property maps to the 'PostedURN' column in the database.
        ///</summary>
        public System.Int32 PostedURN
        {
            get { return Convert.ToInt32(_postedURN.CurrentValue); }
            set
            {
                if (Convert.ToInt32(_postedURN.CurrentValue) != value) { DataStateChanged(DataRowState.Modified,FIELD_POSTEDURN); }
                _postedURN.CurrentValue = Convert.ToInt32(value);
                _postedURN.IsDirty = true;
            }
        }

        ///<summary>
        ///The PostingError property maps to the 'PostingError' column in the database.
        ///</summary>
        public System.String PostingError
        {
            get { return Convert.ToString(_postingError.CurrentValue); }
            set
            {
                if (Convert.ToString(_postingError.CurrentValue) != value) { DataStateChanged(DataRowState.Modified,FIELD_POSTINGERROR); }
                _postingError.CurrentValue = Convert.ToString(value);
                _postingError.IsDirty = true;
            }
        }

        ///<summary>
        ///Populate method: initializes the object with the values from the Reader's current row.
        ///Columns holding DBNull are skipped.  The DataRowState is set to Unchanged.
        ///</summary>
        ///<param name="reader">An OleDbDataReader positioned on a row of valid data; its column values update the object's DataFields.</param>
        protected override void Populate(OleDbDataReader reader)
        {
            // DBNull columns are skipped, so those fields keep their current defaults instead of
            // becoming null; the reader column names must match the FIELD_ constants.
            if (reader[FIELD_SUPPLIERINVOICEPOSTINGID] != DBNull.Value) { _supplierInvoicePostingID.CurrentValue = reader[FIELD_SUPPLIERINVOICEPOSTINGID]; _supplierInvoicePostingID.OriginalValue=reader[FIELD_SUPPLIERINVOICEPOSTINGID]; }
            if (reader[FIELD_SUPPLIERINVOICEID] != DBNull.Value) { _supplierInvoiceID.CurrentValue = reader[FIELD_SUPPLIERINVOICEID]; _supplierInvoiceID.OriginalValue=reader[FIELD_SUPPLIERINVOICEID]; }
            if (reader[FIELD_DOCUMENTTYPEID] != DBNull.Value) { _documentTypeID.CurrentValue = reader[FIELD_DOCUMENTTYPEID]; _documentTypeID.OriginalValue=reader[FIELD_DOCUMENTTYPEID]; }
            if (reader[FIELD_DOCUMENTDATE] != DBNull.Value) { _documentDate.CurrentValue = reader[FIELD_DOCUMENTDATE]; _documentDate.OriginalValue=reader[FIELD_DOCUMENTDATE]; }
            if (reader[FIELD_POSTEDNETVALUE] != DBNull.Value) { _postedNetValue.CurrentValue = reader[FIELD_POSTEDNETVALUE]; _postedNetValue.OriginalValue=reader[FIELD_POSTEDNETVALUE]; }
            if (reader[FIELD_POSTEDTAXVALUE] != DBNull.Value) { _postedTaxValue.CurrentValue = reader[FIELD_POSTEDTAXVALUE]; _postedTaxValue.OriginalValue=reader[FIELD_POSTEDTAXVALUE]; }
            if (reader[FIELD_POSTEDBY] != DBNull.Value) { _postedBy.CurrentValue = reader[FIELD_POSTEDBY]; _postedBy.OriginalValue=reader[FIELD_POSTEDBY]; }
            if (reader[FIELD_POSTEDON] != DBNull.Value) { _postedOn.CurrentValue = reader[FIELD_POSTEDON]; _postedOn.OriginalValue=reader[FIELD_POSTEDON]; }
            if (reader[FIELD_POSTEDURN] != DBNull.Value) { _postedURN.CurrentValue = reader[FIELD_POSTEDURN]; _postedURN.OriginalValue=reader[FIELD_POSTEDURN]; }
            if (reader[FIELD_POSTINGERROR] != DBNull.Value) { _postingError.CurrentValue = reader[FIELD_POSTINGERROR]; _postingError.OriginalValue=reader[FIELD_POSTINGERROR]; }
            // Loading sets Unchanged so a freshly read row is not written back by the next Update.
            _dataRowState = DataRowState.Unchanged;
        }

        #region DataObject Property Methods

        ///<summary>
        ///The Update method is overriden based on its row's DataRowState.
        ///
        ///Modified -- calling the Update method will fire this block.  ValidateField is called.  Necessary fields will be 
        ///initialized and an Update command will be prepared and executed.
        ///
        ///Added --  calling the Update method will fire this block. ValidateField is called.  An Insert command will be prepared 
        ///and executed into the database.   
        ///
        ///Deleted -- calling the Update method will fire this block.  A Delete command will be prepared and executed.
        ///After a row is deleted, the DataRowState should be manually set to "AddNew" in order for the object to support a new Insert.  
        ///The object state will remain the same once a DataRowState is set to "Deleted" and Update is called.
        ///</summary>
        public override void Update()
        {
            // Unchanged rows send no command at all, which keeps repeated Update calls from
            // writing the same row twice.
            if (_dataRowState == DataRowState.Unchanged) { return; }

            // Updating a database row is a database command, so create the command
            using (OleDbCommand cmdUpdate = new OleDbCommand())
            {
                // The command joins the shared connection and its current transaction, so the write
                // commits or rolls back with the rest of that transaction.
                cmdUpdate.Connection = (OleDbConnection)_serverConnection.ActiveConnection;
                cmdUpdate.CommandType = CommandType.Text;
                cmdUpdate.Transaction = (OleDbTransaction)_serverConnection.ActiveTransaction;

                if(_dataRowState == DataRowState.Added)
                {
                    ValidateField();
                    InitInsertCommand(cmdUpdate);
                }
                else if(_dataRowState == DataRowState.Modified)
                {
                    ValidateField();
                    InitUpdateCommand(cmdUpdate);
                }
                else if(_dataRowState == DataRowState.Deleted)
                {
                    // Deletes skip ValidateField, so a row can be removed even when its field values
                    // would fail validation.
                    InitDeleteCommand(cmdUpdate);
                }

                //Execute command.
                cmdUpdate.ExecuteNonQuery();
                if(_dataRowState == DataRowState.Added)
                {
                    // The insert parameters are cleared first because the identity query has no
                    // placeholders and leftover parameters would be sent with it.
                    cmdUpdate.Parameters.Clear();
                    // After an insert the same command and connection are reused to read the identity
                    // value generated for the new row, so the object carries its database key from
                    // here on.
                    cmdUpdate.CommandText = "SELECT @@IDENTITY;";
                    // The key comes back as a string here; the SupplierInvoicePostingID getter
                    // converts it with Convert.ToInt32 on each read.
                    _supplierInvoicePostingID.CurrentValue = _serverConnection.ExecuteScalarAsString(cmdUpdate);
                }
            }

            // Every branch ends Unchanged, including Deleted, so calling Update again after a
            // delete does nothing until the state is set by hand.
            _dataRowState = DataRowState.Unchanged;
        }

        #endregion

        ///<summary>
        ///Adds a DataField to the base field collection.
        ///</summary>
        ///<param name="field">A valid DataField object which the base collection will store.</param>
        protected virtual void OnAddingDataFieldToCollection(DataField field)
        {
            _fields.Add(field);
        }

        ///<summary>
        ///InitializeDataFieldCollection is called as the object is being constructed and adds each of the object's DataFields 
        ///to the base DataFieldCollection.
        ///</summary> 
        protected void InitializeDataFieldCollection()
        {
            OnAddingDataFieldToCollection(_supplierInvoicePostingID);
            OnAddingDataFieldToCollection(_supplierInvoiceID);
            OnAddingDataFieldToCollection(_documentTypeID);
            OnAddingDataFieldToCollection(_documentDate);
            OnAddingDataFieldToCollection(_postedNetValue);
            OnAddingDataFieldToCollection(_postedTaxValue);
            OnAddingDataFieldToCollection(_postedBy);
            OnAddingDataFieldToCollection(_postedOn);
            OnAddingDataFieldToCollection(_postedURN);
            OnAddingDataFieldToCollection(_postingError);
        }


        ///<summary>
        ///The ValidateField method validates the fields before allowing an Update to the database.
        ///Non-nullable string fields must not be empty, non-nullable date fields must not hold the minimum date, and 
        ///string fields must not exceed their maximum length.
        ///</summary>
        ///<exception cref="AvValidationException">Exception is thrown when any of the tested fields are not legal values and
        ///the object's data cannot be stored in the database.</exception>
        protected virtual void ValidateField()
        {
            bool isError=false;
            List<AvDataException> validationExceptions = new List<AvDataException>();

            foreach(DataField field in _fields)
            {
                // PostingError is the only nullable field, so it alone may be empty; the length
                // check below still applies to it.
                if(field.Nullable == false)
                {
                    if (field.DataType == typeof(System.String)) 
                    {
                        // An empty or all-whitespace value counts as missing; PostedBy starts as
                        // an empty string, so it must be set before any insert or update.
                        if (Convert.ToString(field.CurrentValue).Trim(  ) == String.Empty ) 
                        {
                            isError = true;
                            validationExceptions.Add(new AvMissingDataException(field));
                        }
                    }

                    if (field.DataType == typeof(System.DateTime)) 
                    {
                        // DocumentDate and PostedOn default to the minimum date, so both must be
                        // given real dates before saving or this check rejects the row.
                        if (MyDateTime.IsMinValue(  (DateTime)field.CurrentValue )) 
                        {
                            isError = true;
                            validationExceptions.Add(new AvInvalidDataException(field));
                        }		
                    }
                }

                if (field.DataType == typeof(System.String))
                {
                    // A MaxLength of -1 means no limit; only PostedBy (30) and PostingError (255)
                    // set one in SetDefaults.
                    if (field.MaxLength != -1)
                    {
                        if (Convert.ToString(field.CurrentValue).Length > field.MaxLength)
                        {
                            isError = true;
                            validationExceptions.Add(new AvDataOverflowException(field));
                        }
                    }
                }
            }

            // All fields are checked before throwing, so one exception reports every bad field at
            // once rather than only the first.
            if(isError == true)
            {
                throw new AvValidationException("Update", TABLE_NAME, validationExceptions);
            }
        }

        private void SetDefaults()
        {
            // The key starts at 0 and is replaced by the identity value after the first insert.
            _supplierInvoicePostingID.CurrentValue = Convert.ToInt32(0);
            _supplierInvoicePostingID.OriginalValue = _supplierInvoicePostingID.CurrentValue;
            // Nullable is false here, but the key is never in the insert column list; the database
            // generates it.
            _supplierInvoicePostingID.Nullable = false;
            _supplierInvoicePostingID.IsIdentity = false;

            _supplierInvoiceID.CurrentValue = Convert.ToInt32(0);
            _supplierInvoiceID.OriginalValue = _supplierInvoiceID.CurrentValue;
            _supplierInvoiceID.Nullable = false;
            _supplierInvoiceID.IsIdentity = false;

            _documentTypeID.CurrentValue = Convert.ToInt32(0);
            _documentTypeID.OriginalValue = _documentTypeID.CurrentValue;
            _documentTypeID.Nullable = false;
            _documentTypeID.IsIdentity = false;

            _documentDate.CurrentValue = Convert.ToDateTime(MyDateTime.MinValue);
            _documentDate.OriginalValue = _documentDate.CurrentValue;
            _documentDate.Nullable = false;
            _documentDate.IsIdentity = false;

            _postedNetValue.CurrentValue = Convert.ToDouble(0);
            _postedNetValue.OriginalValue = _postedNetValue.CurrentValue;
            _postedNetValue.Nullable = false;
            _postedNetValue.IsIdentity = false;

            _postedTaxValue.CurrentValue = Convert.ToDouble(0);
            _postedTaxValue.OriginalValue = _postedTaxValue.CurrentValue;
            _postedTaxValue.Nullable = false;
            _postedTaxValue.IsIdentity = false;

            _postedBy.CurrentValue = Convert.ToString(String.Empty);
            _postedBy.OriginalValue = _postedBy.CurrentValue;
            _postedBy.Nullable = false;
            _postedBy.IsIdentity = false;
            _postedBy.MaxLength = 30;

            _postedOn.CurrentValue = Convert.ToDateTime(MyDateTime.MinValue);
            _postedOn.OriginalValue = _postedOn.CurrentValue;
            _postedOn.Nullable = false;
            _postedOn.IsIdentity = false;

            _postedURN.CurrentValue = Convert.ToInt32(0);
            _postedURN.OriginalValue = _postedURN.CurrentValue;
            _postedURN.Nullable = false;
            _postedURN.IsIdentity = false;

                _postingError.CurrentValue = Convert.ToString(String.Empty);
                _postingError.OriginalValue = _postingError.CurrentValue;
                // Marked nullable so an empty posting error passes validation, since most postings
                // carry no error text.
                _postingError.Nullable = true;
                _postingError.IsIdentity = false;
                _postingError.MaxLength = 255;
        }


        ///<summary>
        ///The InitInsertCommand method takes in a OleDbCommand object and assigns a parameterised SQL insert to it.  
        ///</summary>
        ///<param name="cmd">An OleDbCommand object.</param>
        private void InitInsertCommand(OleDbCommand cmd)
        {
            // The nine placeholders are positional: OLE DB binds parameters by the order they are
            // added, not by name, so the AddWithValue calls below must stay in the same order as
            // this column list.
            string append = "INSERT INTO FCSupplierInvoicePosting (SupplierInvoiceID,DocumentTypeID,DocumentDate,PostedNetValue,PostedTaxValue,PostedBy,PostedOn,PostedURN,PostingError) Values (?,?,?,?,?,?,?,?,?)";
            cmd.Parameters.AddWithValue(FIELD_SUPPLIERINVOICEID, _supplierInvoiceID.CurrentValue);
            cmd.Parameters.AddWithValue(FIELD_DOCUMENTTYPEID, _documentTypeID.CurrentValue);
            cmd.Parameters.AddWithValue(FIELD_DOCUMENTDATE, FormatSQLDate(_documentDate.CurrentValue));
            cmd.Parameters.AddWithValue(FIELD_POSTEDNETVALUE, _postedNetValue.CurrentValue);
            cmd.Parameters.AddWithValue(FIELD_POSTEDTAXVALUE, _postedTaxValue.CurrentValue);
            cmd.Parameters.AddWithValue(FIELD_POSTEDBY, Convert.ToString(_postedBy.CurrentValue));
            cmd.Parameters.AddWithValue(FIELD_POSTEDON, FormatSQLDate(_postedOn.CurrentValue));
            cmd.Parameters.AddWithValue(FIELD_POSTEDURN, _postedURN.CurrentValue);
            cmd.Parameters.AddWithValue(FIELD_POSTINGERROR, Convert.ToString(_postingError.CurrentValue));
            cmd.CommandText = append;
        }


        ///<summary>
        ///The InitUpdateCommand method takes in a OleDbCommand object and assigns a parameterised SQL update to it.  
        ///</summary>
        ///<param name="cmd">An OleDbCommand object.</param>
        private void InitUpdateCommand(OleDbCommand cmd)
        {
            // Parameters bind by position, so the nine SET values are added first and the key
            // parameter for the WHERE clause must be added last, after the string is extended.
            string append = "UPDATE FCSupplierInvoicePosting Set SupplierInvoiceID=?, DocumentTypeID=?, DocumentDate=?, PostedNetValue=?, PostedTaxValue=?, PostedBy=?, PostedOn=?, PostedURN=?, PostingError=?";
            cmd.Parameters.AddWithValue(FIELD_SUPPLIERINVOICEID, _supplierInvoiceID.CurrentValue);
            cmd.Parameters.AddWithValue(FIELD_DOCUMENTTYPEID, _documentTypeID.CurrentValue);
            cmd.Parameters.AddWithValue(FIELD_DOCUMENTDATE, FormatSQLDate(_documentDate.CurrentValue));
            cmd.Parameters.AddWithValue(FIELD_POSTEDNETVALUE, _postedNetValue.CurrentValue);
            cmd.Parameters.AddWithValue(FIELD_POSTEDTAXVALUE, _postedTaxValue.CurrentValue);
            cmd.Parameters.AddWithValue(FIELD_POSTEDBY, Convert.ToString(_postedBy.CurrentValue));
            cmd.Parameters.AddWithValue(FIELD_POSTEDON, FormatSQLDate(_postedOn.CurrentValue));
            cmd.Parameters.AddWithValue(FIELD_POSTEDURN, _postedURN.CurrentValue);
            cmd.Parameters.AddWithValue(FIELD_POSTINGERROR, Convert.ToString(_postingError.CurrentValue));
            // The WHERE clause on the primary key is what limits the update to this one row; the
            // key parameter added next fills its placeholder.
            append =  string.Format("{0} where {1}=?",append, FIELD_SUPPLIERINVOICEPOSTINGID);
            cmd.Parameters.AddWithValue(FIELD_SUPPLIERINVOICEPOSTINGID, _supplierInvoicePostingID.CurrentValue);
            cmd.CommandText = append;
        }

        ///<summary>
        ///The InitDeleteCommand method takes in a OleDbCommand object and assigns a SQL string to its member string variable.  A SQL command 
        ///deletes a record from the database.
        ///</summary>
        ///<param name="cmd">An OleDbCommand object.</param>
        private void InitDeleteCommand(OleDbCommand cmd)
        {
            string append = "Delete from {0} where {1}=?";
            append = string.Format(append,TABLE_NAME,FIELD_SUPPLIERINVOICEPOSTINGID);
            cmd.Parameters.AddWithValue(FIELD_SUPPLIERINVOICEPOSTINGID, _supplierInvoicePostingID.CurrentValue);
            cmd.CommandText = append;
        }

        ///<summary>
        ///FormatSQLDate formats the time stamp so the proper syntax in t-sql commands is maintained.
        ///</summary>
        ///<returns>A formatted date string.</returns>
        private string FormatSQLDate(object date)
        {
            // Dates are sent as text in year-month-day 24-hour form, so a time of 2:05:09 PM on 3
            // July 2015 becomes "2015-07-03 14:05:09"; fractions of a second are dropped.
            return  Convert.ToDateTime(date).ToString("yyyy-MM-dd HH:mm:ss");
        }

    }
}
