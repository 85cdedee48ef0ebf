/*
 * Maps one row of the FCPostInvoiceCreditLine table to an object of twenty typed DataField values
 * and writes changes back through OleDb. Populate copies a reader row into the fields and marks
 * the object Unchanged. Property setters report changes through DataStateChanged and mark fields
 * dirty. Update then reads _dataRowState to choose an INSERT, UPDATE or DELETE, validates the
 * fields first for inserts and updates, and runs the command on the connection and transaction
 * held by _serverConnection. The constructor registers every field in _fields and then applies the
 * defaults, nullability and maximum lengths that ValidateField later enforces.
 */
namespace Obtaza.PrideLia.Franchise.PersistentObjects
{
	using System;
	using System.Data;
	using System.Data.OleDb;
	using System.Collections.Generic;
    using Obtaza.Data.Core;
    using Obtaza.CodeBase;

    /// <summary>
	/// This object represents the properties and methods of a PersistentFCPostInvoiceCreditLine.
	/// </summary>
	public class PersistentFCPostInvoiceCreditLine : OleDbBaseDataObject
	{
		/// <summary>
		/// Bracketed table name. InitDeleteCommand formats it into its SQL and ValidateField passes
		/// it to AvValidationException, while InitInsertCommand and InitUpdateCommand write the
		/// name without brackets in their literal SQL.
		/// </summary>
		public const string TABLE_NAME="[FCPostInvoiceCreditLine]";
		/// <summary>
		/// Each FIELD_ constant is both the reader column name Populate looks up and the name
		/// handed to DataStateChanged. The insert and update SQL spell the same column names out
		/// literally, so renaming a column means changing both places.
		/// </summary>
		public const string FIELD_INVOICECREDITLINEID="InvoiceCreditLineID";
		public const string FIELD_INVOICECREDITID="InvoiceCreditID";
		public const string FIELD_LINENUMBER="LineNumber";
		public const string FIELD_PRODUCTMAPPINGID="ProductMappingID";
		public const string FIELD_PRODUCTCODE="ProductCode";
		public const string FIELD_PRODUCTDESCRIPTION="ProductDescription";
		public const string FIELD_LINEQUANTITY="LineQuantity";
		public const string FIELD_UNITPRICE="UnitPrice";
		public const string FIELD_LINENETVALUE="LineNetValue";
		public const string FIELD_LINEDISCOUNTVALUE="LineDiscountValue";
		public const string FIELD_TAXRATE="TaxRate";
		public const string FIELD_LINETAXVALUE="LineTaxValue";
		public const string FIELD_SAGETAXCODE="SageTaxCode";
		public const string FIELD_SAGENOMINALCODE="SageNominalCode";
		public const string FIELD_SAGENOMINALDESCR="SageNominalDescr";
		public const string FIELD_SAGEDEPARTMENT="SageDepartment";
		public const string FIELD_LOGINNAME="LoginName";
		public const string FIELD_RECORDTIMESTAMP="RecordTimeStamp";
		public const string FIELD_TAXMAPPINGID="TaxMappingID";
		public const string FIELD_ORIGINALSAGENOMINALCODE="OriginalSageNominalCode";

		// The names the business objects read: TableName, PK_NAME and the FIELD_ names they use.
		public const string TableName=TABLE_NAME;
		public const string PK_NAME=FIELD_INVOICECREDITLINEID;
		public const string FIELD_InvoiceCreditID=FIELD_INVOICECREDITID;
		public const string FIELD_LineNumber=FIELD_LINENUMBER;
		public const string FIELD_ProductMappingID=FIELD_PRODUCTMAPPINGID;
		public const string FIELD_TaxMappingID=FIELD_TAXMAPPINGID;

		/// <summary>
		/// Every DataField carries a current and an original value plus the Nullable, IsIdentity
		/// and MaxLength settings assigned in SetDefaults. The key field is the only one built with
		/// true as its third argument.
		/// </summary>
		protected DataField _invoiceCreditLineID = new DataField(FIELD_INVOICECREDITLINEID, typeof (int), true);
		protected DataField _invoiceCreditID = new DataField(FIELD_INVOICECREDITID, typeof (int), false);
		protected DataField _lineNumber = new DataField(FIELD_LINENUMBER, typeof (Int16), false);
		protected DataField _productMappingID = new DataField(FIELD_PRODUCTMAPPINGID, typeof (int), false);
		protected DataField _productCode = new DataField(FIELD_PRODUCTCODE, typeof (string), false);
		protected DataField _productDescription = new DataField(FIELD_PRODUCTDESCRIPTION, typeof (string), false);
		protected DataField _lineQuantity = new DataField(FIELD_LINEQUANTITY, typeof (double), false);
		protected DataField _unitPrice = new DataField(FIELD_UNITPRICE, typeof (double), false);
		protected DataField _lineNetValue = new DataField(FIELD_LINENETVALUE, typeof (double), false);
		protected DataField _lineDiscountValue = new DataField(FIELD_LINEDISCOUNTVALUE, typeof (double), false);
		protected DataField _taxRate = new DataField(FIELD_TAXRATE, typeof (double), false);
		protected DataField _lineTaxValue = new DataField(FIELD_LINETAXVALUE, typeof (double), false);
		protected DataField _sageTaxCode = new DataField(FIELD_SAGETAXCODE, typeof (string), false);
		protected DataField _sageNominalCode = new DataField(FIELD_SAGENOMINALCODE, typeof (string), false);
		protected DataField _sageNominalDescr = new DataField(FIELD_SAGENOMINALDESCR, typeof (string), false);
		protected DataField _sageDepartment = new DataField(FIELD_SAGEDEPARTMENT, typeof (string), false);
		protected DataField _loginName = new DataField(FIELD_LOGINNAME, typeof (string), false);
		protected DataField _recordTimeStamp = new DataField(FIELD_RECORDTIMESTAMP, typeof (DateTime), false);
		protected DataField _taxMappingID = new DataField(FIELD_TAXMAPPINGID, typeof (int), false);
		protected DataField _originalSageNominalCode = new DataField(FIELD_ORIGINALSAGENOMINALCODE, typeof (string), false);

		/// <summary>
		/// InitializeDataFieldCollection puts all twenty fields into _fields, which ValidateField
		/// walks, and SetDefaults then gives each one its starting value, nullability and length
		/// limit. Because OnAddingDataFieldToCollection is virtual, a derived override runs here
		/// before the derived constructor's own body.
		/// </summary>
		public PersistentFCPostInvoiceCreditLine()
		{
			InitializeDataFieldCollection();
			SetDefaults();
		}

		#region Properties

		/// <summary>
		/// Every property follows this pattern. The getter converts CurrentValue to the property
		/// type. The setter compares the converted old value with the new one and passes Modified
		/// and the column name to DataStateChanged only when they differ. It then stores the value
		/// and sets IsDirty even when the value was equal.
		/// </summary>
		public int InvoiceCreditLineID
		{
			get{ return Convert.ToInt32(_invoiceCreditLineID.CurrentValue);}
			set
			{
				if(Convert.ToInt32(_invoiceCreditLineID.CurrentValue)!= value)
					DataStateChanged(DataRowState.Modified, FIELD_INVOICECREDITLINEID);

				_invoiceCreditLineID.CurrentValue = Convert.ToInt32(value);
				_invoiceCreditLineID.IsDirty=true;
			}
		}

		public int InvoiceCreditID
		{
			get{ return Convert.ToInt32(_invoiceCreditID.CurrentValue);}
			set
			{
				if(Convert.ToInt32(_invoiceCreditID.CurrentValue)!= value)
					DataStateChanged(DataRowState.Modified, FIELD_INVOICECREDITID);

				_invoiceCreditID.CurrentValue = Convert.ToInt32(value);
				_invoiceCreditID.IsDirty=true;
			}
		}

		/// <summary>
		/// LineNumber is stored as Int16, so a line number must lie between -32768 and 32767;
		/// AddWithValue sends it as a small integer parameter.
		/// </summary>
		public Int16 LineNumber
		{
			get{ return Convert.ToInt16(_lineNumber.CurrentValue);}
			set
			{
				if(Convert.ToInt16(_lineNumber.CurrentValue)!= value)
					DataStateChanged(DataRowState.Modified, FIELD_LINENUMBER);

				_lineNumber.CurrentValue = Convert.ToInt16(value);
				_lineNumber.IsDirty=true;
			}
		}

		public int ProductMappingID
		{
			get{ return Convert.ToInt32(_productMappingID.CurrentValue);}
			set
			{
				if(Convert.ToInt32(_productMappingID.CurrentValue)!= value)
					DataStateChanged(DataRowState.Modified, FIELD_PRODUCTMAPPINGID);

				_productMappingID.CurrentValue = Convert.ToInt32(value);
				_productMappingID.IsDirty=true;
			}
		}

		/// <summary>
		/// Assigning null stores null, but the getter returns an empty string because
		/// Convert.ToString of a null object gives string.Empty. AddParameter also sends an empty
		/// string, and ValidateField treats it as missing since this field is not nullable.
		/// </summary>
		public string ProductCode
		{
			get{ return Convert.ToString(_productCode.CurrentValue);}
			set
			{
				if(Convert.ToString(_productCode.CurrentValue)!= value)
					DataStateChanged(DataRowState.Modified, FIELD_PRODUCTCODE);

				_productCode.CurrentValue = Convert.ToString(value);
				_productCode.IsDirty=true;
			}
		}

		public string ProductDescription
		{
			get{ return Convert.ToString(_productDescription.CurrentValue);}
			set
			{
				if(Convert.ToString(_productDescription.CurrentValue)!= value)
					DataStateChanged(DataRowState.Modified, FIELD_PRODUCTDESCRIPTION);

				_productDescription.CurrentValue = Convert.ToString(value);
				_productDescription.IsDirty=true;
			}
		}

		/// <summary>
		/// The double values are stored exactly as given. Nothing in this class derives
		/// LineNetValue or LineTaxValue from quantity, price or rate, so any relation between them
		/// is left to the caller.
		/// </summary>
		public double LineQuantity
		{
			get{ return Convert.ToDouble(_lineQuantity.CurrentValue);}
			set
			{
				if(Convert.ToDouble(_lineQuantity.CurrentValue)!= value)
					DataStateChanged(DataRowState.Modified, FIELD_LINEQUANTITY);

				_lineQuantity.CurrentValue = Convert.ToDouble(value);
				_lineQuantity.IsDirty=true;
			}
		}

		public double UnitPrice
		{
			get{ return Convert.ToDouble(_unitPrice.CurrentValue);}
			set
			{
				if(Convert.ToDouble(_unitPrice.CurrentValue)!= value)
					DataStateChanged(DataRowState.Modified, FIELD_UNITPRICE);

				_unitPrice.CurrentValue = Convert.ToDouble(value);
				_unitPrice.IsDirty=true;
			}
		}

		public double LineNetValue
		{
			get{ return Convert.ToDouble(_lineNetValue.CurrentValue);}
			set
			{
				if(Convert.ToDouble(_lineNetValue.CurrentValue)!= value)
					DataStateChanged(DataRowState.Modified, FIELD_LINENETVALUE);

				_lineNetValue.CurrentValue = Convert.ToDouble(value);
				_lineNetValue.IsDirty=true;
			}
		}

		public double LineDiscountValue
		{
			get{ return Convert.ToDouble(_lineDiscountValue.CurrentValue);}
			set
			{
				if(Convert.ToDouble(_lineDiscountValue.CurrentValue)!= value)
					DataStateChanged(DataRowState.Modified, FIELD_LINEDISCOUNTVALUE);

				_lineDiscountValue.CurrentValue = Convert.ToDouble(value);
				_lineDiscountValue.IsDirty=true;
			}
		}

		public double TaxRate
		{
			get{ return Convert.ToDouble(_taxRate.CurrentValue);}
			set
			{
				if(Convert.ToDouble(_taxRate.CurrentValue)!= value)
					DataStateChanged(DataRowState.Modified, FIELD_TAXRATE);

				_taxRate.CurrentValue = Convert.ToDouble(value);
				_taxRate.IsDirty=true;
			}
		}

		public double LineTaxValue
		{
			get{ return Convert.ToDouble(_lineTaxValue.CurrentValue);}
			set
			{
				if(Convert.ToDouble(_lineTaxValue.CurrentValue)!= value)
					DataStateChanged(DataRowState.Modified, FIELD_LINETAXVALUE);

				_lineTaxValue.CurrentValue = Convert.ToDouble(value);
				_lineTaxValue.IsDirty=true;
			}
		}

		public string SageTaxCode
		{
			get{ return Convert.ToString(_sageTaxCode.CurrentValue);}
			set
			{
				if(Convert.ToString(_sageTaxCode.CurrentValue)!= value)
					DataStateChanged(DataRowState.Modified, FIELD_SAGETAXCODE);

				_sageTaxCode.CurrentValue = Convert.ToString(value);
				_sageTaxCode.IsDirty=true;
			}
		}

		public string SageNominalCode
		{
			get{ return Convert.ToString(_sageNominalCode.CurrentValue);}
			set
			{
				if(Convert.ToString(_sageNominalCode.CurrentValue)!= value)
					DataStateChanged(DataRowState.Modified, FIELD_SAGENOMINALCODE);

				_sageNominalCode.CurrentValue = Convert.ToString(value);
				_sageNominalCode.IsDirty=true;
			}
		}

		public string SageNominalDescr
		{
			get{ return Convert.ToString(_sageNominalDescr.CurrentValue);}
			set
			{
				if(Convert.ToString(_sageNominalDescr.CurrentValue)!= value)
					DataStateChanged(DataRowState.Modified, FIELD_SAGENOMINALDESCR);

				_sageNominalDescr.CurrentValue = Convert.ToString(value);
				_sageNominalDescr.IsDirty=true;
			}
		}

		public string SageDepartment
		{
			get{ return Convert.ToString(_sageDepartment.CurrentValue);}
			set
			{
				if(Convert.ToString(_sageDepartment.CurrentValue)!= value)
					DataStateChanged(DataRowState.Modified, FIELD_SAGEDEPARTMENT);

				_sageDepartment.CurrentValue = Convert.ToString(value);
				_sageDepartment.IsDirty=true;
			}
		}

		public string LoginName
		{
			get{ return Convert.ToString(_loginName.CurrentValue);}
			set
			{
				if(Convert.ToString(_loginName.CurrentValue)!= value)
					DataStateChanged(DataRowState.Modified, FIELD_LOGINNAME);

				_loginName.CurrentValue = Convert.ToString(value);
				_loginName.IsDirty=true;
			}
		}

		/// <summary>
		/// The setter compares the full-precision DateTime. Values that differ only below one
		/// second still raise DataStateChanged, even though AddParameter writes both as the same
		/// whole second.
		/// </summary>
		public DateTime RecordTimeStamp
		{
			get{ return Convert.ToDateTime(_recordTimeStamp.CurrentValue);}
			set
			{
				if(Convert.ToDateTime(_recordTimeStamp.CurrentValue)!= value)
					DataStateChanged(DataRowState.Modified, FIELD_RECORDTIMESTAMP);

				_recordTimeStamp.CurrentValue = Convert.ToDateTime(value);
				_recordTimeStamp.IsDirty=true;
			}
		}

		public int TaxMappingID
		{
			get{ return Convert.ToInt32(_taxMappingID.CurrentValue);}
			set
			{
				if(Convert.ToInt32(_taxMappingID.CurrentValue)!= value)
					DataStateChanged(DataRowState.Modified, FIELD_TAXMAPPINGID);

				_taxMappingID.CurrentValue = Convert.ToInt32(value);
				_taxMappingID.IsDirty=true;
			}
		}

		public string OriginalSageNominalCode
		{
			get{ return Convert.ToString(_originalSageNominalCode.CurrentValue);}
			set
			{
				if(Convert.ToString(_originalSageNominalCode.CurrentValue)!= value)
					DataStateChanged(DataRowState.Modified, FIELD_ORIGINALSAGENOMINALCODE);

				_originalSageNominalCode.CurrentValue = Convert.ToString(value);
				_originalSageNominalCode.IsDirty=true;
			}
		}
		#endregion

		#region Methods

		/// <summary>
		/// Populate reads each column by name, so the reader's current row must include all twenty
		/// columns or the indexer throws. A DBNull column is skipped, which leaves the field at its
		/// SetDefaults value rather than null, for example 0 for LineDiscountValue or an empty
		/// string for SageNominalDescr. Current and original values are set together, so a freshly
		/// loaded field holds no pending change.
		/// </summary>
		protected override void Populate(OleDbDataReader reader)
		{
			if(reader[FIELD_INVOICECREDITLINEID] != System.DBNull.Value)
			{
				_invoiceCreditLineID.CurrentValue=reader[FIELD_INVOICECREDITLINEID];
				_invoiceCreditLineID.OriginalValue=reader[FIELD_INVOICECREDITLINEID];
			}
			if(reader[FIELD_INVOICECREDITID] != System.DBNull.Value)
			{
				_invoiceCreditID.CurrentValue=reader[FIELD_INVOICECREDITID];
				_invoiceCreditID.OriginalValue=reader[FIELD_INVOICECREDITID];
			}
			if(reader[FIELD_LINENUMBER] != System.DBNull.Value)
			{
				_lineNumber.CurrentValue=reader[FIELD_LINENUMBER];
				_lineNumber.OriginalValue=reader[FIELD_LINENUMBER];
			}
			if(reader[FIELD_PRODUCTMAPPINGID] != System.DBNull.Value)
			{
				_productMappingID.CurrentValue=reader[FIELD_PRODUCTMAPPINGID];
				_productMappingID.OriginalValue=reader[FIELD_PRODUCTMAPPINGID];
			}
			if(reader[FIELD_PRODUCTCODE] != System.DBNull.Value)
			{
				_productCode.CurrentValue=reader[FIELD_PRODUCTCODE];
				_productCode.OriginalValue=reader[FIELD_PRODUCTCODE];
			}
			if(reader[FIELD_PRODUCTDESCRIPTION] != System.DBNull.Value)
			{
				_productDescription.CurrentValue=reader[FIELD_PRODUCTDESCRIPTION];
				_productDescription.OriginalValue=reader[FIELD_PRODUCTDESCRIPTION];
			}
			if(reader[FIELD_LINEQUANTITY] != System.DBNull.Value)
			{
				_lineQuantity.CurrentValue=reader[FIELD_LINEQUANTITY];
				_lineQuantity.OriginalValue=reader[FIELD_LINEQUANTITY];
			}
			if(reader[FIELD_UNITPRICE] != System.DBNull.Value)
			{
				_unitPrice.CurrentValue=reader[FIELD_UNITPRICE];
				_unitPrice.OriginalValue=reader[FIELD_UNITPRICE];
			}
			if(reader[FIELD_LINENETVALUE] != System.DBNull.Value)
			{
				_lineNetValue.CurrentValue=reader[FIELD_LINENETVALUE];
				_lineNetValue.OriginalValue=reader[FIELD_LINENETVALUE];
			}
			if(reader[FIELD_LINEDISCOUNTVALUE] != System.DBNull.Value)
			{
				_lineDiscountValue.CurrentValue=reader[FIELD_LINEDISCOUNTVALUE];
				_lineDiscountValue.OriginalValue=reader[FIELD_LINEDISCOUNTVALUE];
			}
			if(reader[FIELD_TAXRATE] != System.DBNull.Value)
			{
				_taxRate.CurrentValue=reader[FIELD_TAXRATE];
				_taxRate.OriginalValue=reader[FIELD_TAXRATE];
			}
			if(reader[FIELD_LINETAXVALUE] != System.DBNull.Value)
			{
				_lineTaxValue.CurrentValue=reader[FIELD_LINETAXVALUE];
				_lineTaxValue.OriginalValue=reader[FIELD_LINETAXVALUE];
			}
			if(reader[FIELD_SAGETAXCODE] != System.DBNull.Value)
			{
				_sageTaxCode.CurrentValue=reader[FIELD_SAGETAXCODE];
				_sageTaxCode.OriginalValue=reader[FIELD_SAGETAXCODE];
			}
			if(reader[FIELD_SAGENOMINALCODE] != System.DBNull.Value)
			{
				_sageNominalCode.CurrentValue=reader[FIELD_SAGENOMINALCODE];
				_sageNominalCode.OriginalValue=reader[FIELD_SAGENOMINALCODE];
			}
			if(reader[FIELD_SAGENOMINALDESCR] != System.DBNull.Value)
			{
				_sageNominalDescr.CurrentValue=reader[FIELD_SAGENOMINALDESCR];
				_sageNominalDescr.OriginalValue=reader[FIELD_SAGENOMINALDESCR];
			}
			if(reader[FIELD_SAGEDEPARTMENT] != System.DBNull.Value)
			{
				_sageDepartment.CurrentValue=reader[FIELD_SAGEDEPARTMENT];
				_sageDepartment.OriginalValue=reader[FIELD_SAGEDEPARTMENT];
			}
			if(reader[FIELD_LOGINNAME] != System.DBNull.Value)
			{
				_loginName.CurrentValue=reader[FIELD_LOGINNAME];
				_loginName.OriginalValue=reader[FIELD_LOGINNAME];
			}
			if(reader[FIELD_RECORDTIMESTAMP] != System.DBNull.Value)
			{
				_recordTimeStamp.CurrentValue=reader[FIELD_RECORDTIMESTAMP];
				_recordTimeStamp.OriginalValue=reader[FIELD_RECORDTIMESTAMP];
			}
			if(reader[FIELD_TAXMAPPINGID] != System.DBNull.Value)
			{
				_taxMappingID.CurrentValue=reader[FIELD_TAXMAPPINGID];
				_taxMappingID.OriginalValue=reader[FIELD_TAXMAPPINGID];
			}
			if(reader[FIELD_ORIGINALSAGENOMINALCODE] != System.DBNull.Value)
			{
				_originalSageNominalCode.CurrentValue=reader[FIELD_ORIGINALSAGENOMINALCODE];
				_originalSageNominalCode.OriginalValue=reader[FIELD_ORIGINALSAGENOMINALCODE];
			}
			// Marking the object Unchanged after loading makes a following Update return at once,
			// unless a setter or other code changes the state.
			_dataRowState = DataRowState.Unchanged;
		}

		/// <summary>
		/// Update builds one command for the current state on the connection and transaction held
		/// by _serverConnection, so it runs inside whatever transaction has been opened there. An
		/// Unchanged object does nothing.
		/// </summary>
		public override void Update()
		{
			if(_dataRowState == DataRowState.Unchanged)
				return;
			else
			{
				// The using block disposes the command, including its reuse for SELECT @@IDENTITY,
				// after both statements have run. The connection belongs to _serverConnection and
				// is not closed here.
				using (OleDbCommand cmd = new OleDbCommand())
				{
                    cmd.Connection = (OleDbConnection)_serverConnection.ActiveConnection;
					cmd.CommandType = CommandType.Text;
					cmd.Transaction = (OleDbTransaction)_serverConnection.ActiveTransaction;

					// Only Added and Modified objects are validated; a Deleted object is removed
					// without checking its field values. ValidateField throws before any SQL is
					// built, so an invalid object leaves both the database and its own state
					// untouched.
					if(_dataRowState == DataRowState.Added)
					{
						this.ValidateField();
						this.InitInsertCommand(cmd);
					}
					else if(_dataRowState == DataRowState.Modified)
					{
						this.ValidateField();
						this.InitUpdateCommand(cmd);
					}
					else if(_dataRowState == DataRowState.Deleted)
					{
						this.InitDeleteCommand(cmd);
					}
				
					// The row count returned by ExecuteNonQuery is ignored. An UPDATE or DELETE
					// whose key matches no row still completes, and the object becomes Unchanged.
					cmd.ExecuteNonQuery();

					// After an insert, the same command is reused for SELECT @@IDENTITY, so the
					// query runs on the same connection and transaction. Its parameters are
					// cleared first because the query has no placeholders. The key is stored as
					// the string ExecuteScalarAsString returns, and the getter converts it, so
					// "42" reads back as 42.
					if (_dataRowState == DataRowState.Added)
					{
						cmd.Parameters.Clear();
						cmd.CommandText = "SELECT @@IDENTITY;";
						_invoiceCreditLineID.CurrentValue = _serverConnection.ExecuteScalarAsString(cmd);
					}
				}
			}

			// Reached on every successful path. If the command throws, this line is skipped and
			// the object keeps its Added, Modified or Deleted state, so Update can be called
			// again.
			_dataRowState=DataRowState.Unchanged;
		}
		#endregion

		#region Private Methods

		/// <summary>
		/// InitializeDataFieldCollection registers each field through this hook. Overriding it
		/// changes what ends up in _fields, and with that, what ValidateField checks.
		/// </summary>
		protected virtual void OnAddingDataFieldToCollection( DataField field )
		{
			this._fields.Add( field );
		}

		/// <summary>
		/// The order here sets the order in which ValidateField visits fields, and so the order of
		/// errors inside the thrown AvValidationException. It does not affect the SQL, whose
		/// parameter order is fixed in the Init command methods.
		/// </summary>
		protected void InitializeDataFieldCollection()
		{
			OnAddingDataFieldToCollection(_invoiceCreditLineID);
			OnAddingDataFieldToCollection(_invoiceCreditID);
			OnAddingDataFieldToCollection(_lineNumber);
			OnAddingDataFieldToCollection(_productMappingID);
			OnAddingDataFieldToCollection(_productCode);
			OnAddingDataFieldToCollection(_productDescription);
			OnAddingDataFieldToCollection(_lineQuantity);
			OnAddingDataFieldToCollection(_unitPrice);
			OnAddingDataFieldToCollection(_lineNetValue);
			OnAddingDataFieldToCollection(_lineDiscountValue);
			OnAddingDataFieldToCollection(_taxRate);
			OnAddingDataFieldToCollection(_lineTaxValue);
			OnAddingDataFieldToCollection(_sageTaxCode);
			OnAddingDataFieldToCollection(_sageNominalCode);
			OnAddingDataFieldToCollection(_sageNominalDescr);
			OnAddingDataFieldToCollection(_sageDepartment);
			OnAddingDataFieldToCollection(_loginName);
			OnAddingDataFieldToCollection(_recordTimeStamp);
			OnAddingDataFieldToCollection(_taxMappingID);
			OnAddingDataFieldToCollection(_originalSageNominalCode);
		}

		/// <summary>
		/// ValidateField collects every problem before throwing, so one AvValidationException lists
		/// all failing fields at once. A non-nullable string that is empty or whitespace gives
		/// AvMissingDataException. A non-nullable date for which MyDateTime.IsMinValue is true
		/// gives AvInvalidDataException. Numeric fields are never checked.
		/// </summary>
		protected virtual void ValidateField()
		{
			bool hasError = false;
			List<AvDataException> avMasterException = new List<AvDataException>();

			foreach (DataField df in _fields)
			{
				if (!df.Nullable)
				{
					if (df.DataType == typeof(string))
					{
						if (Convert.ToString(df.CurrentValue).Trim() == string.Empty)
						{
							hasError = true;
							avMasterException.Add(new AvMissingDataException(df));
						}
					}
					else if (df.DataType == typeof(DateTime))
					{
						if (MyDateTime.IsMinValue((DateTime)df.CurrentValue))
						{
							hasError = true;
							avMasterException.Add(new AvInvalidDataException(df));
						}
					}
				}
				// The length check applies to every string field, nullable or not, and a MaxLength
				// of -1 skips it. For example, a 21-character ProductCode against its MaxLength of
				// 20 adds an AvDataOverflowException; a null value converts to an empty string and
				// passes this check.
				if (df.DataType == typeof(string))
				{
					//Add this field MaxLength has been set and then it'll check if the string exceed the limit or not.
					if (df.MaxLength != -1)
					{
						if (Convert.ToString(df.CurrentValue).Length > df.MaxLength)
						{
							hasError = true;
							avMasterException.Add(new AvDataOverflowException(df));
						}
					}
				}
			}

			if (hasError)
			{
				// The operation name passed here is Update even when the object is being inserted.
				throw new AvValidationException("Update", TABLE_NAME, avMasterException);
			}
		}

		/// <summary>
		/// Five fields are marked nullable: InvoiceCreditLineID, LineDiscountValue, LineTaxValue,
		/// SageNominalDescr and OriginalSageNominalCode. The other string fields start empty but
		/// are not nullable. A new line therefore fails validation until ProductCode,
		/// ProductDescription, SageTaxCode, SageNominalCode, SageDepartment and LoginName all hold
		/// non-blank text.
		/// </summary>
		private void  SetDefaults()
		{
			// Each original value is set equal to its current one, so the defaults start out as
			// the loaded baseline rather than as pending edits.
			_invoiceCreditLineID.CurrentValue=Convert.ToInt32(0);
			_invoiceCreditLineID.OriginalValue=_invoiceCreditLineID.CurrentValue;
			_invoiceCreditLineID.Nullable=true;
			_invoiceCreditLineID.IsIdentity=false;
			_invoiceCreditID.CurrentValue=Convert.ToInt32(0);
			_invoiceCreditID.OriginalValue=_invoiceCreditID.CurrentValue;
			_invoiceCreditID.Nullable=false;
			_invoiceCreditID.IsIdentity=false;
			_lineNumber.CurrentValue=Convert.ToInt16(0);
			_lineNumber.OriginalValue=_lineNumber.CurrentValue;
			_lineNumber.Nullable=false;
			_lineNumber.IsIdentity=false;
			_productMappingID.CurrentValue=Convert.ToInt32(0);
			_productMappingID.OriginalValue=_productMappingID.CurrentValue;
			_productMappingID.Nullable=false;
			_productMappingID.IsIdentity=false;
			_productCode.CurrentValue=Convert.ToString(string.Empty);
			_productCode.OriginalValue=_productCode.CurrentValue;
			_productCode.Nullable=false;
			_productCode.IsIdentity=false;
			// The MaxLength values here are the limits ValidateField enforces: 20 for ProductCode,
			// 60 for both descriptions, 3 for SageTaxCode and SageDepartment, 8 for both nominal
			// codes and 30 for LoginName.
			_productCode.MaxLength=20;
			_productDescription.CurrentValue=Convert.ToString(string.Empty);
			_productDescription.OriginalValue=_productDescription.CurrentValue;
			_productDescription.Nullable=false;
			_productDescription.IsIdentity=false;
			_productDescription.MaxLength=60;
			_lineQuantity.CurrentValue=Convert.ToDouble(0);
			_lineQuantity.OriginalValue=_lineQuantity.CurrentValue;
			_lineQuantity.Nullable=false;
			_lineQuantity.IsIdentity=false;
			_unitPrice.CurrentValue=Convert.ToDouble(0);
			_unitPrice.OriginalValue=_unitPrice.CurrentValue;
			_unitPrice.Nullable=false;
			_unitPrice.IsIdentity=false;
			_lineNetValue.CurrentValue=Convert.ToDouble(0);
			_lineNetValue.OriginalValue=_lineNetValue.CurrentValue;
			_lineNetValue.Nullable=false;
			_lineNetValue.IsIdentity=false;
			_lineDiscountValue.CurrentValue=Convert.ToDouble(0);
			_lineDiscountValue.OriginalValue=_lineDiscountValue.CurrentValue;
			_lineDiscountValue.Nullable=true;
			_lineDiscountValue.IsIdentity=false;
			_taxRate.CurrentValue=Convert.ToDouble(0);
			_taxRate.OriginalValue=_taxRate.CurrentValue;
			_taxRate.Nullable=false;
			_taxRate.IsIdentity=false;
			_lineTaxValue.CurrentValue=Convert.ToDouble(0);
			_lineTaxValue.OriginalValue=_lineTaxValue.CurrentValue;
			_lineTaxValue.Nullable=true;
			_lineTaxValue.IsIdentity=false;
			_sageTaxCode.CurrentValue=Convert.ToString(string.Empty);
			_sageTaxCode.OriginalValue=_sageTaxCode.CurrentValue;
			_sageTaxCode.Nullable=false;
			_sageTaxCode.IsIdentity=false;
			_sageTaxCode.MaxLength=3;
			_sageNominalCode.CurrentValue=Convert.ToString(string.Empty);
			_sageNominalCode.OriginalValue=_sageNominalCode.CurrentValue;
			_sageNominalCode.Nullable=false;
			_sageNominalCode.IsIdentity=false;
			_sageNominalCode.MaxLength=8;
			_sageNominalDescr.CurrentValue=Convert.ToString(string.Empty);
			_sageNominalDescr.OriginalValue=_sageNominalDescr.CurrentValue;
			_sageNominalDescr.Nullable=true;
			_sageNominalDescr.IsIdentity=false;
			_sageNominalDescr.MaxLength=60;
			_sageDepartment.CurrentValue=Convert.ToString(string.Empty);
			_sageDepartment.OriginalValue=_sageDepartment.CurrentValue;
			_sageDepartment.Nullable=false;
			_sageDepartment.IsIdentity=false;
			_sageDepartment.MaxLength=3;
			_loginName.CurrentValue=Convert.ToString(string.Empty);
			_loginName.OriginalValue=_loginName.CurrentValue;
			_loginName.Nullable=false;
			_loginName.IsIdentity=false;
			_loginName.MaxLength=30;
			// A new object is stamped with the local time when it is constructed. The non-nullable
			// date check therefore passes unless a minimum value is assigned, and AddParameter
			// drops the fraction of a second when the value is written.
			_recordTimeStamp.CurrentValue=Convert.ToDateTime(DateTime.Now);
			_recordTimeStamp.OriginalValue=_recordTimeStamp.CurrentValue;
			_recordTimeStamp.Nullable=false;
			_recordTimeStamp.IsIdentity=false;
			_taxMappingID.CurrentValue=Convert.ToInt32(0);
			_taxMappingID.OriginalValue=_taxMappingID.CurrentValue;
			_taxMappingID.Nullable=false;
			_taxMappingID.IsIdentity=false;
			_originalSageNominalCode.CurrentValue=Convert.ToString(string.Empty);
			_originalSageNominalCode.OriginalValue=_originalSageNominalCode.CurrentValue;
			_originalSageNominalCode.Nullable=true;
			_originalSageNominalCode.IsIdentity=false;
			_originalSageNominalCode.MaxLength=8;
		}

		private void  InitInsertCommand(OleDbCommand cmd)
		{
			string strSQL="INSERT INTO FCPostInvoiceCreditLine (InvoiceCreditID,LineNumber,ProductMappingID,ProductCode,ProductDescription,LineQuantity,UnitPrice,LineNetValue,LineDiscountValue,TaxRate,LineTaxValue,SageTaxCode,SageNominalCode,SageNominalDescr,SageDepartment,LoginName,RecordTimeStamp,TaxMappingID,OriginalSageNominalCode) Values (";
			strSQL+="?"; AddParameter(cmd, _invoiceCreditID);
			strSQL+=",?"; AddParameter(cmd, _lineNumber);
			strSQL+=",?"; AddParameter(cmd, _productMappingID);
			strSQL+=",?"; AddParameter(cmd, _productCode);
			strSQL+=",?"; AddParameter(cmd, _productDescription);
			strSQL+=",?"; AddParameter(cmd, _lineQuantity);
			strSQL+=",?"; AddParameter(cmd, _unitPrice);
			strSQL+=",?"; AddParameter(cmd, _lineNetValue);
			strSQL+=",?"; AddParameter(cmd, _lineDiscountValue);
			strSQL+=",?"; AddParameter(cmd, _taxRate);
			strSQL+=",?"; AddParameter(cmd, _lineTaxValue);
			strSQL+=",?"; AddParameter(cmd, _sageTaxCode);
			strSQL+=",?"; AddParameter(cmd, _sageNominalCode);
			strSQL+=",?"; AddParameter(cmd, _sageNominalDescr);
			strSQL+=",?"; AddParameter(cmd, _sageDepartment);
			strSQL+=",?"; AddParameter(cmd, _loginName);
			strSQL+=",?"; AddParameter(cmd, _recordTimeStamp);
			strSQL+=",?"; AddParameter(cmd, _taxMappingID);
			strSQL+=",?"; AddParameter(cmd, _originalSageNominalCode);
			strSQL+=")";
			cmd.CommandText = strSQL;
		}

		/// <summary>
		/// All nineteen non-key columns are written on every update, not only the dirty ones. The
		/// key parameter is added last because its placeholder is the last ? in the text.
		/// </summary>
		private void  InitUpdateCommand(OleDbCommand cmd)
		{
			string strSQL="UPDATE FCPostInvoiceCreditLine";
			strSQL+=" Set InvoiceCreditID=?"; AddParameter(cmd, _invoiceCreditID);
			strSQL+=", LineNumber=?"; AddParameter(cmd, _lineNumber);
			strSQL+=", ProductMappingID=?"; AddParameter(cmd, _productMappingID);
			strSQL+=", ProductCode=?"; AddParameter(cmd, _productCode);
			strSQL+=", ProductDescription=?"; AddParameter(cmd, _productDescription);
			strSQL+=", LineQuantity=?"; AddParameter(cmd, _lineQuantity);
			strSQL+=", UnitPrice=?"; AddParameter(cmd, _unitPrice);
			strSQL+=", LineNetValue=?"; AddParameter(cmd, _lineNetValue);
			strSQL+=", LineDiscountValue=?"; AddParameter(cmd, _lineDiscountValue);
			strSQL+=", TaxRate=?"; AddParameter(cmd, _taxRate);
			strSQL+=", LineTaxValue=?"; AddParameter(cmd, _lineTaxValue);
			strSQL+=", SageTaxCode=?"; AddParameter(cmd, _sageTaxCode);
			strSQL+=", SageNominalCode=?"; AddParameter(cmd, _sageNominalCode);
			strSQL+=", SageNominalDescr=?"; AddParameter(cmd, _sageNominalDescr);
			strSQL+=", SageDepartment=?"; AddParameter(cmd, _sageDepartment);
			strSQL+=", LoginName=?"; AddParameter(cmd, _loginName);
			strSQL+=", RecordTimeStamp=?"; AddParameter(cmd, _recordTimeStamp);
			strSQL+=", TaxMappingID=?"; AddParameter(cmd, _taxMappingID);
			strSQL+=", OriginalSageNominalCode=?"; AddParameter(cmd, _originalSageNominalCode);
			strSQL+=" where InvoiceCreditLineID=?"; AddParameter(cmd, _invoiceCreditLineID);
			cmd.CommandText = strSQL;
		}

		/// <summary>
		/// Only the key parameter is bound, so the row chosen depends solely on
		/// InvoiceCreditLineID; with the default key, the where clause compares against 0.
		/// </summary>
		private void  InitDeleteCommand(OleDbCommand cmd)
		{
			string strSQL="Delete from {0} where {1}=?";
			strSQL=string.Format(strSQL, TABLE_NAME, FIELD_INVOICECREDITLINEID);
			AddParameter(cmd, _invoiceCreditLineID);
			cmd.CommandText = strSQL;
		}

		/// <summary>
		/// Every value is added under the name ?, as positional OleDb parameters require, and
		/// AddWithValue infers the parameter type from the value. A null CurrentValue, such as a
		/// string set to null, is sent as an empty string rather than DBNull.
		/// </summary>
		private void AddParameter(OleDbCommand cmd, DataField field)
		{
			object value = field.CurrentValue;
			if (value == null)
				value = string.Empty;
			else if (value is DateTime)
				value = TruncateSQLDate(value);

			cmd.Parameters.AddWithValue("?", value);
		}

		/// <summary>
		/// Removes the sub-second part by subtracting the remainder of Ticks modulo TicksPerSecond.
		/// For 12:00:05.7 the remainder is 7,000,000 ticks, leaving 12:00:05. AddTicks keeps the
		/// original Kind.
		/// </summary>
		private DateTime TruncateSQLDate(object date)
		{
			DateTime value = Convert.ToDateTime(date);
			return value.AddTicks(-(value.Ticks % TimeSpan.TicksPerSecond));
		}
		#endregion
	}

}
