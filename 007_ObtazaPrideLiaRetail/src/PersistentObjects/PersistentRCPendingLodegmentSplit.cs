/*
 * Maps one row of the RCPendingLodegmentSplit table to an object that holds each column as a
 * DataField with a current and an original value. The constructor registers every field in _fields
 * and then applies defaults. Populate fills the fields from a reader and marks the row Unchanged,
 * and the setters mark it Modified when a value changes. Update turns the row state into an
 * INSERT, UPDATE or DELETE on the active connection and transaction. Added and Modified rows are
 * first validated against the Nullable and MaxLength rules set in SetDefaults.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.OleDb;
using Obtaza.Data.Core;
using Obtaza.CodeBase;

namespace Obtaza.PrideLia.Retail.PersistentObjects
{
	public class PersistentRCPendingLodegmentSplit : OleDbBaseDataObject 
	{
		/// <summary>
		/// TABLE_NAME keeps the square brackets and is used by the delete statement and in
		/// validation errors; the insert and update statements write the table name without
		/// brackets.
		/// </summary>
		public const string TABLE_NAME = "[RCPendingLodegmentSplit]";
		public const string FIELD_PENDINGLODGEMENTSPLITID = "PendingLodgementSplitID";
		public const string FIELD_SHOPID = "ShopID";
		public const string FIELD_TRANSACTIONDATE = "TransactionDate";
		public const string FIELD_TRANSACTIONTYPELINKID = "TransactionTypeLinkID";
		public const string FIELD_RECEIPTVALUE = "ReceiptValue";
		public const string FIELD_RECEIPTREFERENCE = "ReceiptReference";
		public const string FIELD_ISVALUEMODIFIED = "IsValueModified";
		public const string FIELD_MODIFIEDBY = "ModifiedBy";
		public const string FIELD_LOGINNAME = "LoginName";
		public const string FIELD_RECORDTIMESTAMP = "RecordTimeStamp";
		// The name the business objects read.
		public const string FIELD_IsValueModified = FIELD_ISVALUEMODIFIED;
	
		/// <summary>
		/// ValidateField tests the Type given to each DataField to choose between the string checks
		/// and the DateTime checks.
		/// </summary>
		protected DataField	_pendingLodgementSplitID = new DataField("PendingLodgementSplitID", typeof(int), true);
		protected DataField	_shopID = new DataField("ShopID", typeof(int), false);
		protected DataField	_transactionDate = new DataField("TransactionDate", typeof(System.DateTime), false);
		protected DataField	_transactionTypeLinkID = new DataField("TransactionTypeLinkID", typeof(int), false);
		protected DataField	_receiptValue = new DataField("ReceiptValue", typeof(double), false);
		protected DataField	_receiptReference = new DataField("ReceiptReference", typeof(string), false);
		protected DataField	_isValueModified = new DataField("IsValueModified", typeof(bool), false);
		protected DataField	_modifiedBy = new DataField("ModifiedBy", typeof(string), false);
		protected DataField	_loginName = new DataField("LoginName", typeof(string), false);
		protected DataField	_recordTimeStamp = new DataField("RecordTimeStamp", typeof(System.DateTime), false);
		
		/// <summary>
		/// Registers all ten fields in _fields, which ValidateField walks, and then gives each one
		/// a starting value, a nullability flag and, for three of the strings, a maximum length.
		/// </summary>
		public PersistentRCPendingLodegmentSplit()
		{
			InitializeDataFieldCollection();
			SetDefaults();
		}
		
		/// <summary>
		/// Like every setter below, this reports Modified through DataStateChanged only when the
		/// converted current value differs. It still marks the field dirty on every assignment,
		/// even one that leaves the value unchanged.
		/// </summary>
		public int PendingLodgementSplitID
		{
			get
			{
				// Before the first insert this reads the 0 set in SetDefaults. After Update saves
				// an Added row it holds the identity read back as a string, which Convert.ToInt32
				// parses.
				return Convert.ToInt32(_pendingLodgementSplitID.CurrentValue);
			}
			set
			{
				if( Convert.ToInt32(_pendingLodgementSplitID.CurrentValue) != value)
				{
				    DataStateChanged(DataRowState.Modified,FIELD_PENDINGLODGEMENTSPLITID);
				}
				_pendingLodgementSplitID.CurrentValue = Convert.ToInt32(value);
				_pendingLodgementSplitID.IsDirty = true;
			}
		}
		
		public int ShopID
		{
			get
			{
				return Convert.ToInt32(_shopID.CurrentValue);
			}
			set
			{
				if( Convert.ToInt32(_shopID.CurrentValue) != value)
				{
				    DataStateChanged(DataRowState.Modified,FIELD_SHOPID);
				}
				_shopID.CurrentValue = Convert.ToInt32(value);
				_shopID.IsDirty = true;
			}
		}
		
		public System.DateTime TransactionDate
		{
			get
			{
				return Convert.ToDateTime(_transactionDate.CurrentValue);
			}
			set
			{
				if( Convert.ToDateTime(_transactionDate.CurrentValue) != value)
				{
				    DataStateChanged(DataRowState.Modified,FIELD_TRANSACTIONDATE);
				}
				_transactionDate.CurrentValue = Convert.ToDateTime(value);
				_transactionDate.IsDirty = true;
			}
		}
		
		public int TransactionTypeLinkID
		{
			get
			{
				return Convert.ToInt32(_transactionTypeLinkID.CurrentValue);
			}
			set
			{
				if( Convert.ToInt32(_transactionTypeLinkID.CurrentValue) != value)
				{
				    DataStateChanged(DataRowState.Modified,FIELD_TRANSACTIONTYPELINKID);
				}
				_transactionTypeLinkID.CurrentValue = Convert.ToInt32(value);
				_transactionTypeLinkID.IsDirty = true;
			}
		}
		
		public double ReceiptValue
		{
			get
			{
				return Convert.ToDouble(_receiptValue.CurrentValue);
			}
			set
			{
				// Doubles are compared exactly, so a difference in even the last bit marks the row
				// Modified.
				if( Convert.ToDouble(_receiptValue.CurrentValue) != value)
				{
				    DataStateChanged(DataRowState.Modified,FIELD_RECEIPTVALUE);
				}
				_receiptValue.CurrentValue = Convert.ToDouble(value);
				_receiptValue.IsDirty = true;
			}
		}
		
		public string ReceiptReference
		{
			get
			{
				return Convert.ToString(_receiptReference.CurrentValue);
			}
			set
			{
				// The string != comparison is ordinal and case-sensitive, so changing only the
				// letter case still marks the row Modified.
				if( Convert.ToString(_receiptReference.CurrentValue) != value)
				{
				    DataStateChanged(DataRowState.Modified,FIELD_RECEIPTREFERENCE);
				}
				_receiptReference.CurrentValue = Convert.ToString(value);
				_receiptReference.IsDirty = true;
			}
		}
		
		public bool IsValueModified
		{
			get
			{
				return Convert.ToBoolean(_isValueModified.CurrentValue);
			}
			set
			{
				if( Convert.ToBoolean(_isValueModified.CurrentValue) != value)
				{
				    DataStateChanged(DataRowState.Modified,FIELD_ISVALUEMODIFIED);
				}
				_isValueModified.CurrentValue = Convert.ToBoolean(value);
				_isValueModified.IsDirty = true;
			}
		}
		
		public string ModifiedBy
		{
			get
			{
				return Convert.ToString(_modifiedBy.CurrentValue);
			}
			set
			{
				if( Convert.ToString(_modifiedBy.CurrentValue) != value)
				{
				    DataStateChanged(DataRowState.Modified,FIELD_MODIFIEDBY);
				}
				_modifiedBy.CurrentValue = Convert.ToString(value);
				_modifiedBy.IsDirty = true;
			}
		}
		
		public string LoginName
		{
			get
			{
				return Convert.ToString(_loginName.CurrentValue);
			}
			set
			{
				if( Convert.ToString(_loginName.CurrentValue) != value)
				{
				    DataStateChanged(DataRowState.Modified,FIELD_LOGINNAME);
				}
				_loginName.CurrentValue = Convert.ToString(value);
				_loginName.IsDirty = true;
			}
		}
		
		public System.DateTime RecordTimeStamp
		{
			get
			{
				return Convert.ToDateTime(_recordTimeStamp.CurrentValue);
			}
			set
			{
				if( Convert.ToDateTime(_recordTimeStamp.CurrentValue) != value)
				{
				    DataStateChanged(DataRowState.Modified,FIELD_RECORDTIMESTAMP);
				}
				_recordTimeStamp.CurrentValue = Convert.ToDateTime(value);
				_recordTimeStamp.IsDirty = true;
			}
		}
		

	
		/// <summary>
		/// Columns that come back as DBNull are skipped, so those fields keep what they held
		/// before, which on a fresh object is the SetDefaults value. For every other column, both
		/// the current and the original value take the database value.
		/// </summary>
		protected override void Populate(OleDbDataReader reader)
		{
		    

			if(reader[FIELD_PENDINGLODGEMENTSPLITID] != System.DBNull.Value)
			{
				_pendingLodgementSplitID.CurrentValue = reader[FIELD_PENDINGLODGEMENTSPLITID];
				_pendingLodgementSplitID.OriginalValue = reader[FIELD_PENDINGLODGEMENTSPLITID];
			}
			if(reader[FIELD_SHOPID] != System.DBNull.Value)
			{
				_shopID.CurrentValue = reader[FIELD_SHOPID];
				_shopID.OriginalValue = reader[FIELD_SHOPID];
			}
			if(reader[FIELD_TRANSACTIONDATE] != System.DBNull.Value)
			{
				_transactionDate.CurrentValue = reader[FIELD_TRANSACTIONDATE];
				_transactionDate.OriginalValue = reader[FIELD_TRANSACTIONDATE];
			}
			if(reader[FIELD_TRANSACTIONTYPELINKID] != System.DBNull.Value)
			{
				_transactionTypeLinkID.CurrentValue = reader[FIELD_TRANSACTIONTYPELINKID];
				_transactionTypeLinkID.OriginalValue = reader[FIELD_TRANSACTIONTYPELINKID];
			}
			if(reader[FIELD_RECEIPTVALUE] != System.DBNull.Value)
			{
				_receiptValue.CurrentValue = reader[FIELD_RECEIPTVALUE];
				_receiptValue.OriginalValue = reader[FIELD_RECEIPTVALUE];
			}
			if(reader[FIELD_RECEIPTREFERENCE] != System.DBNull.Value)
			{
				_receiptReference.CurrentValue = reader[FIELD_RECEIPTREFERENCE];
				_receiptReference.OriginalValue = reader[FIELD_RECEIPTREFERENCE];
			}
			if(reader[FIELD_ISVALUEMODIFIED] != System.DBNull.Value)
			{
				_isValueModified.CurrentValue = reader[FIELD_ISVALUEMODIFIED];
				_isValueModified.OriginalValue = reader[FIELD_ISVALUEMODIFIED];
			}
			if(reader[FIELD_MODIFIEDBY] != System.DBNull.Value)
			{
				_modifiedBy.CurrentValue = reader[FIELD_MODIFIEDBY];
				_modifiedBy.OriginalValue = reader[FIELD_MODIFIEDBY];
			}
			if(reader[FIELD_LOGINNAME] != System.DBNull.Value)
			{
				_loginName.CurrentValue = reader[FIELD_LOGINNAME];
				_loginName.OriginalValue = reader[FIELD_LOGINNAME];
			}
			if(reader[FIELD_RECORDTIMESTAMP] != System.DBNull.Value)
			{
				_recordTimeStamp.CurrentValue = reader[FIELD_RECORDTIMESTAMP];
				_recordTimeStamp.OriginalValue = reader[FIELD_RECORDTIMESTAMP];
			}	
		    
			// Because the row is marked Unchanged here, a loaded object is not written again until
			// a setter changes it.
			_dataRowState = DataRowState.Unchanged;
		}
		
		/// <summary>
		/// Needs an open ActiveConnection on _serverConnection. The command also joins
		/// ActiveTransaction, so the write commits or rolls back together with the rest of that
		/// transaction.
		/// </summary>
		public override void Update()
		{
			// An Unchanged row returns before any command is created, so calling Update on a
			// loaded, untouched object does no database work.
			if (_dataRowState == DataRowState.Unchanged) return;
	
			using (OleDbCommand cmd = new OleDbCommand())
			{
			
				cmd.Connection=(OleDbConnection)_serverConnection.ActiveConnection;
				cmd.CommandType = CommandType.Text;
				cmd.Transaction = (OleDbTransaction)_serverConnection.ActiveTransaction;
			
				if( _dataRowState == DataRowState.Added)
				{
					// Validation runs before the command is built, so an invalid row throws
					// AvValidationException without reaching the database. Deleted rows are not
					// validated.
					ValidateField();
					InitInsertCommand(cmd);
				}
		        else if(_dataRowState == DataRowState.Modified)
		        {
					ValidateField();
		            InitUpdateCommand(cmd);
		        }
		        else if(_dataRowState == DataRowState.Deleted)
		        {
		            InitDeleteCommand(cmd);
		        }	
	                    
                cmd.ExecuteNonQuery();;
	        
            	// For a new row, the generated key is read back with SELECT @@IDENTITY on the same
            	// command, connection and transaction, after the insert parameters are cleared.
            	// The key arrives as a string, and the ID getter converts it.
            	if(_dataRowState == DataRowState.Added)
            	{
		           cmd.Parameters.Clear();
		           cmd.CommandText = "SELECT @@IDENTITY;";
		           _pendingLodgementSplitID.CurrentValue = _serverConnection.ExecuteScalarAsString(cmd);
            	}
			}

	        // Every successful path leaves the row Unchanged, so a second Update call does
	        // nothing. If ExecuteNonQuery throws, this line is not reached and the state stays as
	        // it was.
	        _dataRowState = DataRowState.Unchanged;
		}
		
		/// <summary>
		/// A subclass can override this to add, skip or wrap fields as they are registered. Only
		/// fields that end up in _fields are validated.
		/// </summary>
		protected virtual void OnAddingDataFieldToCollection(DataField field)
		{
		    _fields.Add(field);
		}

		
		protected void InitializeDataFieldCollection()
		{
	        OnAddingDataFieldToCollection(_pendingLodgementSplitID);
	        OnAddingDataFieldToCollection(_shopID);
	        OnAddingDataFieldToCollection(_transactionDate);
	        OnAddingDataFieldToCollection(_transactionTypeLinkID);
	        OnAddingDataFieldToCollection(_receiptValue);
	        OnAddingDataFieldToCollection(_receiptReference);
	        OnAddingDataFieldToCollection(_isValueModified);
	        OnAddingDataFieldToCollection(_modifiedBy);
	        OnAddingDataFieldToCollection(_loginName);
	        OnAddingDataFieldToCollection(_recordTimeStamp);
		}	    
		
		/// <summary>
		/// Collects every problem before throwing, so a single AvValidationException lists them
		/// all. valid is set to true whenever a problem is found, and only then does the method
		/// throw. For example, a blank LoginName together with a 31-character ModifiedBy gives an
		/// AvMissingDataException and an AvDataOverflowException in one throw.
		/// </summary>
		protected virtual void ValidateField()
		{
			bool			valid=false;
	        List<AvDataException> exceptions = new List<AvDataException>();
	        
	        foreach(DataField field in _fields)
	        {  
	        	// Only non-nullable fields get the blank and minimum-date checks; with SetDefaults
	        	// that means LoginName among the strings, and TransactionDate and RecordTimeStamp
	        	// among the dates. Int, double and bool fields are not checked, so a ShopID of 0
	        	// passes.
	        	if( field.Nullable == false )
	        	{
	            	if( field.DataType == typeof( string ) )
	            	{
	                	// Whitespace counts as blank, so a LoginName of three spaces trims to
	                	// empty and is reported missing.
	                	if( Convert.ToString(field.CurrentValue).Trim() == string.Empty )
	                	{
	                    	valid = true;
	                    	exceptions.Add( new AvMissingDataException( field ) );
	                	}
	            	}
	            	else if( field.DataType == typeof( DateTime ) )
	            	{
	                	// A date still equal to the MyDateTime.MinValue set in SetDefaults is
	                	// reported invalid. The cast assumes CurrentValue holds a DateTime.
	                	if( MyDateTime.IsMinValue((System.DateTime)field.CurrentValue) )
	                	{
	                    	valid = true;
	                    	exceptions.Add( new AvInvalidDataException( field ) );
	                	}
		        	}
	        	}
	            // The length check applies to every string field, nullable or not, whenever
	            // MaxLength is not -1. It counts untrimmed characters, so a 21-character
	            // ReceiptReference exceeds its limit of 20.
	            if( field.DataType == typeof( string )  && 
	                    field.MaxLength != -1 && 
	                        Convert.ToString(field.CurrentValue).Length > field.MaxLength)
	            {
	                    valid = true;
	                    exceptions.Add( new AvDataOverflowException(field ) );
	            }
	        }
	        
	        if( valid )
	        {
		        	throw new AvValidationException("Update",TABLE_NAME, exceptions);
	        }
		}
		
		/// <summary>
		/// Sets a starting value and rules for every field. Original is set equal to current, so a
		/// new object starts with both copies matching.
		/// </summary>
		private void SetDefaults()
		{

	    
	        		_pendingLodgementSplitID.CurrentValue =Convert.ToInt32(0);
	        		_pendingLodgementSplitID.OriginalValue =_pendingLodgementSplitID.CurrentValue;
	        		_pendingLodgementSplitID.Nullable =false;
	        		_pendingLodgementSplitID.IsIdentity =false;
	    
	  
	        		_shopID.CurrentValue =Convert.ToInt32(0);
	        		_shopID.OriginalValue =_shopID.CurrentValue;
	        		_shopID.Nullable =false;
	        		_shopID.IsIdentity =false;
	    
	  
	        		_transactionDate.CurrentValue =Convert.ToDateTime(MyDateTime.MinValue);
	        		_transactionDate.OriginalValue =_transactionDate.CurrentValue;
	        		_transactionDate.Nullable =false;
	        		_transactionDate.IsIdentity =false;
	    
	  
	        		_transactionTypeLinkID.CurrentValue =Convert.ToInt32(0);
	        		_transactionTypeLinkID.OriginalValue =_transactionTypeLinkID.CurrentValue;
	        		_transactionTypeLinkID.Nullable =false;
	        		_transactionTypeLinkID.IsIdentity =false;
	    
	  
	        		_receiptValue.CurrentValue =Convert.ToDouble(0);
	        		_receiptValue.OriginalValue =_receiptValue.CurrentValue;
	        		_receiptValue.Nullable =false;
	        		_receiptValue.IsIdentity =false;
	    
	  
	        		_receiptReference.CurrentValue =Convert.ToString(string.Empty);
	        		_receiptReference.OriginalValue =_receiptReference.CurrentValue;
	        		// ReceiptReference and ModifiedBy are the only nullable fields, so they may be
	        		// blank but are still held to their length limits of 20 and 30.
	        		_receiptReference.Nullable =true;
	        		_receiptReference.IsIdentity =false;
			        _receiptReference.MaxLength = 20;
	    
	  
	        		_isValueModified.CurrentValue =Convert.ToBoolean(false);
	        		_isValueModified.OriginalValue =_isValueModified.CurrentValue;
	        		_isValueModified.Nullable =false;
	        		_isValueModified.IsIdentity =false;
	    
	  
	        		_modifiedBy.CurrentValue =Convert.ToString(string.Empty);
	        		_modifiedBy.OriginalValue =_modifiedBy.CurrentValue;
	        		_modifiedBy.Nullable =true;
	        		_modifiedBy.IsIdentity =false;
			        _modifiedBy.MaxLength = 30;
	    
	  
	        		_loginName.CurrentValue =Convert.ToString(string.Empty);
	        		_loginName.OriginalValue =_loginName.CurrentValue;
	        		// LoginName is non-nullable, so it must be non-blank and at most 30 characters
	        		// long to pass validation.
	        		_loginName.Nullable =false;
	        		_loginName.IsIdentity =false;
			        _loginName.MaxLength = 30;
	    
	  
	        		_recordTimeStamp.CurrentValue =Convert.ToDateTime(MyDateTime.MinValue);
	        		_recordTimeStamp.OriginalValue =_recordTimeStamp.CurrentValue;
	        		_recordTimeStamp.Nullable =false;
	        		_recordTimeStamp.IsIdentity =false;
	    
		}
		
		/// <summary>
		/// OleDb binds ? placeholders by position, not by name, so the AddWithValue calls must stay
		/// in the same order as the column list. The key column is left out of the insert.
		/// </summary>
		private void InitInsertCommand(OleDbCommand cmd)
		{
		    string strSql = "INSERT INTO RCPendingLodegmentSplit (ShopID,TransactionDate,TransactionTypeLinkID,ReceiptValue,ReceiptReference,IsValueModified,ModifiedBy,LoginName,RecordTimeStamp) Values (?,?,?,?,?,?,?,?,?)";
			cmd.Parameters.AddWithValue(FIELD_SHOPID, _shopID.CurrentValue);
			// Dates are sent as text in yyyy-MM-dd HH:mm:ss form, so any fraction of a second is
			// dropped.
			cmd.Parameters.AddWithValue(FIELD_TRANSACTIONDATE, FormatSQLDate(_transactionDate.CurrentValue));
			cmd.Parameters.AddWithValue(FIELD_TRANSACTIONTYPELINKID, _transactionTypeLinkID.CurrentValue);
			cmd.Parameters.AddWithValue(FIELD_RECEIPTVALUE, _receiptValue.CurrentValue);
			cmd.Parameters.AddWithValue(FIELD_RECEIPTREFERENCE, FormatSQLString(_receiptReference.CurrentValue));
			cmd.Parameters.AddWithValue(FIELD_ISVALUEMODIFIED, Convert.ToBoolean(_isValueModified.CurrentValue));
			cmd.Parameters.AddWithValue(FIELD_MODIFIEDBY, FormatSQLString(_modifiedBy.CurrentValue));
			cmd.Parameters.AddWithValue(FIELD_LOGINNAME, FormatSQLString(_loginName.CurrentValue));
			cmd.Parameters.AddWithValue(FIELD_RECORDTIMESTAMP, FormatSQLDate(_recordTimeStamp.CurrentValue));

		    cmd.CommandText = strSql;
		}
		
		private void InitUpdateCommand(OleDbCommand cmd)
		{
		    // Uses the same positional binding as the insert, with the key added last to match the
		    // WHERE placeholder. Every column is rewritten, not only the dirty ones.
		    string strSql = "UPDATE RCPendingLodegmentSplit Set ShopID=?, TransactionDate=?, TransactionTypeLinkID=?, ReceiptValue=?, ReceiptReference=?, IsValueModified=?, ModifiedBy=?, LoginName=?, RecordTimeStamp=? where PendingLodgementSplitID=?";
		    
			cmd.Parameters.AddWithValue(FIELD_SHOPID, _shopID.CurrentValue);
			cmd.Parameters.AddWithValue(FIELD_TRANSACTIONDATE, FormatSQLDate(_transactionDate.CurrentValue));
			cmd.Parameters.AddWithValue(FIELD_TRANSACTIONTYPELINKID, _transactionTypeLinkID.CurrentValue);
			cmd.Parameters.AddWithValue(FIELD_RECEIPTVALUE, _receiptValue.CurrentValue);
			cmd.Parameters.AddWithValue(FIELD_RECEIPTREFERENCE, FormatSQLString(_receiptReference.CurrentValue));
			cmd.Parameters.AddWithValue(FIELD_ISVALUEMODIFIED, Convert.ToBoolean(_isValueModified.CurrentValue));
			cmd.Parameters.AddWithValue(FIELD_MODIFIEDBY, FormatSQLString(_modifiedBy.CurrentValue));
			cmd.Parameters.AddWithValue(FIELD_LOGINNAME, FormatSQLString(_loginName.CurrentValue));
			cmd.Parameters.AddWithValue(FIELD_RECORDTIMESTAMP, FormatSQLDate(_recordTimeStamp.CurrentValue));
			cmd.Parameters.AddWithValue(FIELD_PENDINGLODGEMENTSPLITID, Convert.ToInt32(_pendingLodgementSplitID.CurrentValue));

		    cmd.CommandText = strSql;
		}
		
		private void InitDeleteCommand(OleDbCommand cmd)
		{
		    // The key is formatted into the statement text rather than bound as a parameter, and
		    // the bracketed TABLE_NAME is used here.
		    string strSql = "Delete from {0} where {1}={2}";
		    strSql = string.Format(strSql, TABLE_NAME, FIELD_PENDINGLODGEMENTSPLITID, _pendingLodgementSplitID.CurrentValue.ToString());
		    cmd.CommandText = strSql;
		}
		
		/// <summary>
		/// Convert.ToDateTime also accepts a string, so a date held as text is parsed before it is
		/// formatted.
		/// </summary>
		private string FormatSQLDate(object date)
		{
			return Convert.ToDateTime(date).ToString("yyyy-MM-dd HH:mm:ss");
		}
		
		private string FormatSQLString(object value)
		{
		    // A null value becomes an empty string, so the column receives empty text rather than
		    // SQL NULL.
		    if( value == null)
		        return string.Empty;
		    
		    return value.ToString();
		}
	}
}
