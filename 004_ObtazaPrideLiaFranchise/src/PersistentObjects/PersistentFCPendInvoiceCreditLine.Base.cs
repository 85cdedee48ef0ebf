/*
 * Maps one row of the FCPendInvoiceCreditLine table to an object and writes it back through OLE
 * DB. Each column lives in a DataField that holds a current and an original value, a nullability
 * flag and a maximum length. The public properties convert to and from those fields and report
 * edits through DataStateChanged. The constructor registers every field in _fields before applying
 * defaults, and Populate loads a reader row and marks the object Unchanged. Update then picks an
 * INSERT, UPDATE or DELETE from _dataRowState, validating first for inserts and updates, and
 * builds each statement as literal text.
 */
using System;
using System.Data;
using System.Data.OleDb;
using Obtaza.CodeBase;
using Obtaza.Data.Core;

namespace Obtaza.PrideLia.Franchise.PersistentObjects
{
	/// <summary>
	/// Uses the base members _fields, _dataRowState, _serverConnection and DataStateChanged, which
	/// it does not declare. Populate is where row data comes in, and Update is where it goes out.
	/// </summary>
	public class PersistentFCPendInvoiceCreditLine : OleDbBaseDataObject
	{
		/// <summary>
		/// The square brackets quote the table name. Of the three statements, only the DELETE uses
		/// this constant, while the INSERT and UPDATE text name the table without brackets.
		/// ValidateField also passes it to the validation exception.
		/// </summary>
		public const string TABLE_NAME = "[FCPendInvoiceCreditLine]";

		/// <summary>
		/// Each FIELD_ value must match both the reader column that Populate looks up and the name
		/// given to the matching DataField. The OleDbDataReader string indexer throws when no
		/// column of that name exists.
		/// </summary>
		public const string FIELD_INVOICECREDITLINEID = "InvoiceCreditLineID";
		public const string FIELD_INVOICECREDITID = "InvoiceCreditID";
		public const string FIELD_LINENUMBER = "LineNumber";
		public const string FIELD_PRODUCTMAPPINGID = "ProductMappingID";
		public const string FIELD_PRODUCTCODE = "ProductCode";
		public const string FIELD_PRODUCTDESCRIPTION = "ProductDescription";
		public const string FIELD_LINEQUANTITY = "LineQuantity";
		public const string FIELD_UNITPRICE = "UnitPrice";
		public const string FIELD_LINENETVALUE = "LineNetValue";
		public const string FIELD_LINEDISCOUNTVALUE = "LineDiscountValue";
		public const string FIELD_TAXRATE = "TaxRate";
		public const string FIELD_LINETAXVALUE = "LineTaxValue";
		public const string FIELD_SAGETAXCODE = "SageTaxCode";
		public const string FIELD_SAGENOMINALCODE = "SageNominalCode";
		public const string FIELD_SAGENOMINALDESCR = "SageNominalDescr";
		public const string FIELD_SAGEDEPARTMENT = "SageDepartment";
		public const string FIELD_LOGINNAME = "LoginName";
		public const string FIELD_RECORDTIMESTAMP = "RecordTimeStamp";
		public const string FIELD_TAXMAPPINGID = "TaxMappingID";
		public const string FIELD_ORIGINALSAGENOMINALCODE = "OriginalSageNominalCode";

		// The names the business objects read: TableName, PK_NAME and the FIELD_ names they use.
		public const string TableName = TABLE_NAME;
		/// <summary>
		/// Resolves to InvoiceCreditLineID, the column the UPDATE and DELETE match on and the one
		/// left out of the INSERT column list.
		/// </summary>
		public const string PK_NAME = FIELD_INVOICECREDITLINEID;
		public const string FIELD_InvoiceCreditID = FIELD_INVOICECREDITID;
		public const string FIELD_LineNumber = FIELD_LINENUMBER;
		public const string FIELD_ProductMappingID = FIELD_PRODUCTMAPPINGID;
		public const string FIELD_ProductDescription = FIELD_PRODUCTDESCRIPTION;
		public const string FIELD_LineNetValue = FIELD_LINENETVALUE;
		public const string FIELD_TaxRate = FIELD_TAXRATE;
		public const string FIELD_LineTaxValue = FIELD_LINETAXVALUE;
		public const string FIELD_SageTaxCode = FIELD_SAGETAXCODE;
		public const string FIELD_SageNominalCode = FIELD_SAGENOMINALCODE;
		public const string FIELD_SageNominalDescr = FIELD_SAGENOMINALDESCR;
		public const string FIELD_SageDepartment = FIELD_SAGEDEPARTMENT;
		public const string FIELD_TaxMappingID = FIELD_TAXMAPPINGID;

		#region Instance Variables
		
		/// <summary>
		/// The key field. INSERT and UPDATE never write it as a column value; it only appears in
		/// WHERE clauses, and Update refreshes it from the identity value after an insert.
		/// </summary>
		protected DataField _invoiceCreditLineID = new DataField("InvoiceCreditLineID", typeof(int), true);
		protected DataField _invoiceCreditID = new DataField("InvoiceCreditID", typeof(int), false);
		protected DataField _lineNumber = new DataField("LineNumber", typeof(short), false);
		protected DataField _productMappingID = new DataField("ProductMappingID", typeof(int), false);
		protected DataField _productCode = new DataField("ProductCode", typeof(string), false);
		protected DataField _productDescription = new DataField("ProductDescription", typeof(string), false);
		/// <summary>
		/// The quantity, price, value and rate fields are doubles, so each setter's != test
		/// compares exactly. For example, 0.1 + 0.2 is not equal to 0.3 and so counts as a change.
		/// </summary>
		protected DataField _lineQuantity = new DataField("LineQuantity", typeof(double), false);
		protected DataField _unitPrice = new DataField("UnitPrice", typeof(double), false);
		protected DataField _lineNetValue = new DataField("LineNetValue", typeof(double), false);
		protected DataField _lineDiscountValue = new DataField("LineDiscountValue", typeof(double), false);
		protected DataField _taxRate = new DataField("TaxRate", typeof(double), false);
		protected DataField _lineTaxValue = new DataField("LineTaxValue", typeof(double), false);
		protected DataField _sageTaxCode = new DataField("SageTaxCode", typeof(string), false);
		protected DataField _sageNominalCode = new DataField("SageNominalCode", typeof(string), false);
		protected DataField _sageNominalDescr = new DataField("SageNominalDescr", typeof(string), false);
		protected DataField _sageDepartment = new DataField("SageDepartment", typeof(string), false);
		protected DataField _loginName = new DataField("LoginName", typeof(string), false);
		/// <summary>
		/// Starts as the construction time via SetDefaults, so a new object passes the non-nullable
		/// date check in ValidateField without being set.
		/// </summary>
		protected DataField _recordTimeStamp = new DataField("RecordTimeStamp", typeof(DateTime), false);
		protected DataField _taxMappingID = new DataField("TaxMappingID", typeof(int), false);
		protected DataField _originalSageNominalCode = new DataField("OriginalSageNominalCode", typeof(string), false);

		#endregion
		
		#region Public Properties

		/// <summary>
		/// Every property follows one pattern. The getter converts whatever CurrentValue holds (a
		/// reader value, a default or a stored string) to the property type. The setter reports
		/// Modified with the column name only when the converted old value differs, but it stores
		/// the value and sets IsDirty every time.
		/// </summary>
		public int InvoiceCreditLineID
		{
			// After Update inserts a row, CurrentValue holds the string returned by
			// ExecuteScalarAsString, and Convert.ToInt32 parses that string back into an int here.
			get { return Convert.ToInt32(_invoiceCreditLineID.CurrentValue); }
			set
			{
				if (Convert.ToInt32(_invoiceCreditLineID.CurrentValue) != value)
				{
					DataStateChanged(System.Data.DataRowState.Modified, PersistentFCPendInvoiceCreditLine.FIELD_INVOICECREDITLINEID);
				}
				_invoiceCreditLineID.CurrentValue = Convert.ToInt32(value);
				_invoiceCreditLineID.IsDirty = true;
			}
		}

		/// <summary>
		/// ValidateField checks only string and DateTime fields, so the 0 that SetDefaults gives
		/// this int passes validation and is inserted as-is.
		/// </summary>
		public int InvoiceCreditID
		{
			get { return Convert.ToInt32(_invoiceCreditID.CurrentValue); }
			set
			{
				if (Convert.ToInt32(_invoiceCreditID.CurrentValue) != value)
				{
					DataStateChanged(System.Data.DataRowState.Modified, PersistentFCPendInvoiceCreditLine.FIELD_INVOICECREDITID);
				}
				_invoiceCreditID.CurrentValue = Convert.ToInt32(value);
				_invoiceCreditID.IsDirty = true;
			}
		}

		public short LineNumber
		{
			// Convert.ToInt16 throws OverflowException when CurrentValue holds a number outside
			// -32768 to 32767, for example a wider reader value of 40000.
			get { return Convert.ToInt16(_lineNumber.CurrentValue); }
			set
			{
				if (Convert.ToInt16(_lineNumber.CurrentValue) != value)
				{
					DataStateChanged(System.Data.DataRowState.Modified, PersistentFCPendInvoiceCreditLine.FIELD_LINENUMBER);
				}
				_lineNumber.CurrentValue = Convert.ToInt16(value);
				_lineNumber.IsDirty = true;
			}
		}

		/// <summary>
		/// Not validated, because it is an int. It is written on every insert and update whether or
		/// not it changed.
		/// </summary>
		public int ProductMappingID
		{
			get { return Convert.ToInt32(_productMappingID.CurrentValue); }
			set
			{
				if (Convert.ToInt32(_productMappingID.CurrentValue) != value)
				{
					DataStateChanged(System.Data.DataRowState.Modified, PersistentFCPendInvoiceCreditLine.FIELD_PRODUCTMAPPINGID);
				}
				_productMappingID.CurrentValue = Convert.ToInt32(value);
				_productMappingID.IsDirty = true;
			}
		}

		/// <summary>
		/// Must be non-blank and at most 20 characters by the SetDefaults rules. A whitespace-only
		/// code or a 21-character code makes ValidateField throw.
		/// </summary>
		public string ProductCode
		{
			get { return Convert.ToString(_productCode.CurrentValue); }
			set
			{
				// String != compares by ordinal value, so changing "abc" to "ABC" reports a
				// modification.
				if (Convert.ToString(_productCode.CurrentValue) != value)
				{
					DataStateChanged(System.Data.DataRowState.Modified, PersistentFCPendInvoiceCreditLine.FIELD_PRODUCTCODE);
				}
				_productCode.CurrentValue = Convert.ToString(value);
				_productCode.IsDirty = true;
			}
		}

		/// <summary>
		/// Must be non-blank, with a limit of 60 characters. An apostrophe in it is doubled by
		/// FormatSQLString when the statement is built.
		/// </summary>
		public string ProductDescription
		{
			get { return Convert.ToString(_productDescription.CurrentValue); }
			set
			{
				if (Convert.ToString(_productDescription.CurrentValue) != value)
				{
					DataStateChanged(System.Data.DataRowState.Modified, PersistentFCPendInvoiceCreditLine.FIELD_PRODUCTDESCRIPTION);
				}
				_productDescription.CurrentValue = Convert.ToString(value);
				_productDescription.IsDirty = true;
			}
		}

		/// <summary>
		/// Stored exactly as given. Nothing in this class derives LineNetValue from quantity and
		/// unit price, so callers keep those values consistent themselves.
		/// </summary>
		public double LineQuantity
		{
			get { return Convert.ToDouble(_lineQuantity.CurrentValue); }
			set
			{
				if (Convert.ToDouble(_lineQuantity.CurrentValue) != value)
				{
					DataStateChanged(System.Data.DataRowState.Modified, PersistentFCPendInvoiceCreditLine.FIELD_LINEQUANTITY);
				}
				_lineQuantity.CurrentValue = Convert.ToDouble(value);
				_lineQuantity.IsDirty = true;
			}
		}

		public double UnitPrice
		{
			get { return Convert.ToDouble(_unitPrice.CurrentValue); }
			set
			{
				if (Convert.ToDouble(_unitPrice.CurrentValue) != value)
				{
					DataStateChanged(System.Data.DataRowState.Modified, PersistentFCPendInvoiceCreditLine.FIELD_UNITPRICE);
				}
				_unitPrice.CurrentValue = Convert.ToDouble(value);
				_unitPrice.IsDirty = true;
			}
		}

		/// <summary>
		/// Not recomputed here, and ValidateField does not check doubles, so a value of 0 is
		/// written unchanged.
		/// </summary>
		public double LineNetValue
		{
			get { return Convert.ToDouble(_lineNetValue.CurrentValue); }
			set
			{
				if (Convert.ToDouble(_lineNetValue.CurrentValue) != value)
				{
					DataStateChanged(System.Data.DataRowState.Modified, PersistentFCPendInvoiceCreditLine.FIELD_LINENETVALUE);
				}
				_lineNetValue.CurrentValue = Convert.ToDouble(value);
				_lineNetValue.IsDirty = true;
			}
		}

		/// <summary>
		/// Marked nullable in SetDefaults, but the double property can never carry a null. A DBNull
		/// column is read back as the default 0.
		/// </summary>
		public double LineDiscountValue
		{
			get { return Convert.ToDouble(_lineDiscountValue.CurrentValue); }
			set
			{
				if (Convert.ToDouble(_lineDiscountValue.CurrentValue) != value)
				{
					DataStateChanged(System.Data.DataRowState.Modified, PersistentFCPendInvoiceCreditLine.FIELD_LINEDISCOUNTVALUE);
				}
				_lineDiscountValue.CurrentValue = Convert.ToDouble(value);
				_lineDiscountValue.IsDirty = true;
			}
		}

		/// <summary>
		/// Not used to compute LineTaxValue anywhere in this class; the two are stored
		/// independently.
		/// </summary>
		public double TaxRate
		{
			get { return Convert.ToDouble(_taxRate.CurrentValue); }
			set
			{
				if (Convert.ToDouble(_taxRate.CurrentValue) != value)
				{
					DataStateChanged(System.Data.DataRowState.Modified, PersistentFCPendInvoiceCreditLine.FIELD_TAXRATE);
				}
				_taxRate.CurrentValue = Convert.ToDouble(value);
				_taxRate.IsDirty = true;
			}
		}

		/// <summary>
		/// Nullable like LineDiscountValue, so a DBNull column reads as 0 after Populate.
		/// </summary>
		public double LineTaxValue
		{
			get { return Convert.ToDouble(_lineTaxValue.CurrentValue); }
			set
			{
				if (Convert.ToDouble(_lineTaxValue.CurrentValue) != value)
				{
					DataStateChanged(System.Data.DataRowState.Modified, PersistentFCPendInvoiceCreditLine.FIELD_LINETAXVALUE);
				}
				_lineTaxValue.CurrentValue = Convert.ToDouble(value);
				_lineTaxValue.IsDirty = true;
			}
		}

		/// <summary>
		/// Non-nullable with a limit of 3 characters. For example, "T1" passes, while "T100" adds
		/// an overflow entry in ValidateField.
		/// </summary>
		public string SageTaxCode
		{
			get { return Convert.ToString(_sageTaxCode.CurrentValue); }
			set
			{
				if (Convert.ToString(_sageTaxCode.CurrentValue) != value)
				{
					DataStateChanged(System.Data.DataRowState.Modified, PersistentFCPendInvoiceCreditLine.FIELD_SAGETAXCODE);
				}
				_sageTaxCode.CurrentValue = Convert.ToString(value);
				_sageTaxCode.IsDirty = true;
			}
		}

		/// <summary>
		/// Non-nullable with a limit of 8 characters, the same limit SetDefaults gives
		/// OriginalSageNominalCode.
		/// </summary>
		public string SageNominalCode
		{
			get { return Convert.ToString(_sageNominalCode.CurrentValue); }
			set
			{
				if (Convert.ToString(_sageNominalCode.CurrentValue) != value)
				{
					DataStateChanged(System.Data.DataRowState.Modified, PersistentFCPendInvoiceCreditLine.FIELD_SAGENOMINALCODE);
				}
				_sageNominalCode.CurrentValue = Convert.ToString(value);
				_sageNominalCode.IsDirty = true;
			}
		}

		/// <summary>
		/// Nullable, so an empty description passes the null test, but the 60-character length test
		/// still applies.
		/// </summary>
		public string SageNominalDescr
		{
			get { return Convert.ToString(_sageNominalDescr.CurrentValue); }
			set
			{
				if (Convert.ToString(_sageNominalDescr.CurrentValue) != value)
				{
					DataStateChanged(System.Data.DataRowState.Modified, PersistentFCPendInvoiceCreditLine.FIELD_SAGENOMINALDESCR);
				}
				_sageNominalDescr.CurrentValue = Convert.ToString(value);
				_sageNominalDescr.IsDirty = true;
			}
		}

		/// <summary>
		/// Non-nullable with a limit of 3 characters, so the empty default fails validation until a
		/// value is set.
		/// </summary>
		public string SageDepartment
		{
			get { return Convert.ToString(_sageDepartment.CurrentValue); }
			set
			{
				if (Convert.ToString(_sageDepartment.CurrentValue) != value)
				{
					DataStateChanged(System.Data.DataRowState.Modified, PersistentFCPendInvoiceCreditLine.FIELD_SAGEDEPARTMENT);
				}
				_sageDepartment.CurrentValue = Convert.ToString(value);
				_sageDepartment.IsDirty = true;
			}
		}

		/// <summary>
		/// Non-nullable, up to 30 characters. Like the other required strings, a fresh object fails
		/// validation until it is set.
		/// </summary>
		public string LoginName
		{
			get { return Convert.ToString(_loginName.CurrentValue); }
			set
			{
				if (Convert.ToString(_loginName.CurrentValue) != value)
				{
					DataStateChanged(System.Data.DataRowState.Modified, PersistentFCPendInvoiceCreditLine.FIELD_LOGINNAME);
				}
				_loginName.CurrentValue = Convert.ToString(value);
				_loginName.IsDirty = true;
			}
		}

		/// <summary>
		/// Written with FormatSQLDate, which keeps whole seconds only, so fractions of a second set
		/// here are not stored.
		/// </summary>
		public DateTime RecordTimeStamp
		{
			get { return Convert.ToDateTime(_recordTimeStamp.CurrentValue); }
			set
			{
				if (Convert.ToDateTime(_recordTimeStamp.CurrentValue) != value)
				{
					DataStateChanged(System.Data.DataRowState.Modified, PersistentFCPendInvoiceCreditLine.FIELD_RECORDTIMESTAMP);
				}
				_recordTimeStamp.CurrentValue = Convert.ToDateTime(value);
				_recordTimeStamp.IsDirty = true;
			}
		}

		/// <summary>
		/// An int, so it is not validated, and the default 0 is written if it is never set.
		/// </summary>
		public int TaxMappingID
		{
			get { return Convert.ToInt32(_taxMappingID.CurrentValue); }
			set
			{
				if (Convert.ToInt32(_taxMappingID.CurrentValue) != value)
				{
					DataStateChanged(System.Data.DataRowState.Modified, PersistentFCPendInvoiceCreditLine.FIELD_TAXMAPPINGID);
				}
				_taxMappingID.CurrentValue = Convert.ToInt32(value);
				_taxMappingID.IsDirty = true;
			}
		}

		/// <summary>
		/// Nullable, so it may stay empty, but it is capped at 8 characters like SageNominalCode.
		/// </summary>
		public string OriginalSageNominalCode
		{
			get { return Convert.ToString(_originalSageNominalCode.CurrentValue); }
			set
			{
				if (Convert.ToString(_originalSageNominalCode.CurrentValue) != value)
				{
					DataStateChanged(System.Data.DataRowState.Modified, PersistentFCPendInvoiceCreditLine.FIELD_ORIGINALSAGENOMINALCODE);
				}
				_originalSageNominalCode.CurrentValue = Convert.ToString(value);
				_originalSageNominalCode.IsDirty = true;
			}
		}

		#endregion

		/// <summary>
		/// The fields must be registered before SetDefaults runs so that ValidateField, which walks
		/// _fields, later sees every field along with its Nullable and MaxLength values.
		/// </summary>
		public PersistentFCPendInvoiceCreditLine() : base()
		{
			// Calls the virtual OnAddingDataFieldToCollection from the constructor, so a derived
			// override runs before the derived constructor body.
			InitializeDataFieldCollection();

			// Configures the same DataField instances already in _fields, so the rules set here
			// apply to the collection with no re-registration.
			SetDefaults();
		}

		/// <summary>
		/// Copies each non-null column into both the current and original values. A DBNull column
		/// keeps its SetDefaults value, so a null SageNominalDescr reads as "" and a null
		/// LineTaxValue reads as 0.
		/// </summary>
		protected override void Populate(System.Data.OleDb.OleDbDataReader reader)
		{
			if (reader[PersistentFCPendInvoiceCreditLine.FIELD_INVOICECREDITLINEID] != System.DBNull.Value)
			{
				// Stores the reader's boxed value without conversion. The property getters do the
				// conversion later on each read.
				_invoiceCreditLineID.CurrentValue = reader[PersistentFCPendInvoiceCreditLine.FIELD_INVOICECREDITLINEID];
				_invoiceCreditLineID.OriginalValue = reader[PersistentFCPendInvoiceCreditLine.FIELD_INVOICECREDITLINEID];
			}

			if (reader[PersistentFCPendInvoiceCreditLine.FIELD_INVOICECREDITID] != System.DBNull.Value)
			{
				_invoiceCreditID.CurrentValue = reader[PersistentFCPendInvoiceCreditLine.FIELD_INVOICECREDITID];
				_invoiceCreditID.OriginalValue = reader[PersistentFCPendInvoiceCreditLine.FIELD_INVOICECREDITID];
			}

			if (reader[PersistentFCPendInvoiceCreditLine.FIELD_LINENUMBER] != System.DBNull.Value)
			{
				_lineNumber.CurrentValue = reader[PersistentFCPendInvoiceCreditLine.FIELD_LINENUMBER];
				_lineNumber.OriginalValue = reader[PersistentFCPendInvoiceCreditLine.FIELD_LINENUMBER];
			}

			if (reader[PersistentFCPendInvoiceCreditLine.FIELD_PRODUCTMAPPINGID] != System.DBNull.Value)
			{
				_productMappingID.CurrentValue = reader[PersistentFCPendInvoiceCreditLine.FIELD_PRODUCTMAPPINGID];
				_productMappingID.OriginalValue = reader[PersistentFCPendInvoiceCreditLine.FIELD_PRODUCTMAPPINGID];
			}

			if (reader[PersistentFCPendInvoiceCreditLine.FIELD_PRODUCTCODE] != System.DBNull.Value)
			{
				_productCode.CurrentValue = reader[PersistentFCPendInvoiceCreditLine.FIELD_PRODUCTCODE];
				_productCode.OriginalValue = reader[PersistentFCPendInvoiceCreditLine.FIELD_PRODUCTCODE];
			}

			if (reader[PersistentFCPendInvoiceCreditLine.FIELD_PRODUCTDESCRIPTION] != System.DBNull.Value)
			{
				_productDescription.CurrentValue = reader[PersistentFCPendInvoiceCreditLine.FIELD_PRODUCTDESCRIPTION];
				_productDescription.OriginalValue = reader[PersistentFCPendInvoiceCreditLine.FIELD_PRODUCTDESCRIPTION];
			}

			if (reader[PersistentFCPendInvoiceCreditLine.FIELD_LINEQUANTITY] != System.DBNull.Value)
			{
				_lineQuantity.CurrentValue = reader[PersistentFCPendInvoiceCreditLine.FIELD_LINEQUANTITY];
				_lineQuantity.OriginalValue = reader[PersistentFCPendInvoiceCreditLine.FIELD_LINEQUANTITY];
			}

			if (reader[PersistentFCPendInvoiceCreditLine.FIELD_UNITPRICE] != System.DBNull.Value)
			{
				_unitPrice.CurrentValue = reader[PersistentFCPendInvoiceCreditLine.FIELD_UNITPRICE];
				_unitPrice.OriginalValue = reader[PersistentFCPendInvoiceCreditLine.FIELD_UNITPRICE];
			}

			if (reader[PersistentFCPendInvoiceCreditLine.FIELD_LINENETVALUE] != System.DBNull.Value)
			{
				_lineNetValue.CurrentValue = reader[PersistentFCPendInvoiceCreditLine.FIELD_LINENETVALUE];
				_lineNetValue.OriginalValue = reader[PersistentFCPendInvoiceCreditLine.FIELD_LINENETVALUE];
			}

			if (reader[PersistentFCPendInvoiceCreditLine.FIELD_LINEDISCOUNTVALUE] != System.DBNull.Value)
			{
				_lineDiscountValue.CurrentValue = reader[PersistentFCPendInvoiceCreditLine.FIELD_LINEDISCOUNTVALUE];
				_lineDiscountValue.OriginalValue = reader[PersistentFCPendInvoiceCreditLine.FIELD_LINEDISCOUNTVALUE];
			}

			if (reader[PersistentFCPendInvoiceCreditLine.FIELD_TAXRATE] != System.DBNull.Value)
			{
				_taxRate.CurrentValue = reader[PersistentFCPendInvoiceCreditLine.FIELD_TAXRATE];
				_taxRate.OriginalValue = reader[PersistentFCPendInvoiceCreditLine.FIELD_TAXRATE];
			}

			if (reader[PersistentFCPendInvoiceCreditLine.FIELD_LINETAXVALUE] != System.DBNull.Value)
			{
				_lineTaxValue.CurrentValue = reader[PersistentFCPendInvoiceCreditLine.FIELD_LINETAXVALUE];
				_lineTaxValue.OriginalValue = reader[PersistentFCPendInvoiceCreditLine.FIELD_LINETAXVALUE];
			}

			if (reader[PersistentFCPendInvoiceCreditLine.FIELD_SAGETAXCODE] != System.DBNull.Value)
			{
				_sageTaxCode.CurrentValue = reader[PersistentFCPendInvoiceCreditLine.FIELD_SAGETAXCODE];
				_sageTaxCode.OriginalValue = reader[PersistentFCPendInvoiceCreditLine.FIELD_SAGETAXCODE];
			}

			if (reader[PersistentFCPendInvoiceCreditLine.FIELD_SAGENOMINALCODE] != System.DBNull.Value)
			{
				_sageNominalCode.CurrentValue = reader[PersistentFCPendInvoiceCreditLine.FIELD_SAGENOMINALCODE];
				_sageNominalCode.OriginalValue = reader[PersistentFCPendInvoiceCreditLine.FIELD_SAGENOMINALCODE];
			}

			if (reader[PersistentFCPendInvoiceCreditLine.FIELD_SAGENOMINALDESCR] != System.DBNull.Value)
			{
				_sageNominalDescr.CurrentValue = reader[PersistentFCPendInvoiceCreditLine.FIELD_SAGENOMINALDESCR];
				_sageNominalDescr.OriginalValue = reader[PersistentFCPendInvoiceCreditLine.FIELD_SAGENOMINALDESCR];
			}

			if (reader[PersistentFCPendInvoiceCreditLine.FIELD_SAGEDEPARTMENT] != System.DBNull.Value)
			{
				_sageDepartment.CurrentValue = reader[PersistentFCPendInvoiceCreditLine.FIELD_SAGEDEPARTMENT];
				_sageDepartment.OriginalValue = reader[PersistentFCPendInvoiceCreditLine.FIELD_SAGEDEPARTMENT];
			}

			if (reader[PersistentFCPendInvoiceCreditLine.FIELD_LOGINNAME] != System.DBNull.Value)
			{
				_loginName.CurrentValue = reader[PersistentFCPendInvoiceCreditLine.FIELD_LOGINNAME];
				_loginName.OriginalValue = reader[PersistentFCPendInvoiceCreditLine.FIELD_LOGINNAME];
			}

			if (reader[PersistentFCPendInvoiceCreditLine.FIELD_RECORDTIMESTAMP] != System.DBNull.Value)
			{
				_recordTimeStamp.CurrentValue = reader[PersistentFCPendInvoiceCreditLine.FIELD_RECORDTIMESTAMP];
				_recordTimeStamp.OriginalValue = reader[PersistentFCPendInvoiceCreditLine.FIELD_RECORDTIMESTAMP];
			}

			if (reader[PersistentFCPendInvoiceCreditLine.FIELD_TAXMAPPINGID] != System.DBNull.Value)
			{
				_taxMappingID.CurrentValue = reader[PersistentFCPendInvoiceCreditLine.FIELD_TAXMAPPINGID];
				_taxMappingID.OriginalValue = reader[PersistentFCPendInvoiceCreditLine.FIELD_TAXMAPPINGID];
			}

			if (reader[PersistentFCPendInvoiceCreditLine.FIELD_ORIGINALSAGENOMINALCODE] != System.DBNull.Value)
			{
				_originalSageNominalCode.CurrentValue = reader[PersistentFCPendInvoiceCreditLine.FIELD_ORIGINALSAGENOMINALCODE];
				_originalSageNominalCode.OriginalValue = reader[PersistentFCPendInvoiceCreditLine.FIELD_ORIGINALSAGENOMINALCODE];
			}

			// Marks the loaded row as Unchanged, so Update does nothing until a setter reports a
			// real change.
			_dataRowState = DataRowState.Unchanged;

		}

		/// <summary>
		/// Runs at most one statement per call, chosen by _dataRowState. Only an insert runs a
		/// second query to read back the new key.
		/// </summary>
		public override void Update()
		{
			//Bail out now if no update is needed.

			if (_dataRowState == DataRowState.Unchanged)
			{
				return;
			}

			using (System.Data.OleDb.OleDbCommand cmd = new System.Data.OleDb.OleDbCommand())
			{
				// Uses the shared connection and its current transaction. If ActiveTransaction is
				// null, the cast yields null and the command is given no transaction.
				cmd.Connection = (System.Data.OleDb.OleDbConnection )_serverConnection.ActiveConnection;
				cmd.CommandType = System.Data.CommandType.Text;
				cmd.Transaction = (System.Data.OleDb.OleDbTransaction)_serverConnection.ActiveTransaction;

				if (_dataRowState == System.Data.DataRowState.Added)
				{
					// Validation comes before the statement is built, so a rule failure throws
					// before anything runs and leaves the state as Added.
					ValidateField();
					InitInsertCommand(cmd);
				}
				else if (_dataRowState == System.Data.DataRowState.Modified)
				{
					ValidateField();
					InitUpdateCommand(cmd);
				}
				else if (_dataRowState == System.Data.DataRowState.Deleted)
				{
					// A delete skips validation because it only needs the key value.
					InitDeleteCommand(cmd);
				}

				cmd.ExecuteNonQuery();

				if (_dataRowState == System.Data.DataRowState.Added)
				{
					// Reuses the command with the same connection and transaction, so @@IDENTITY
					// reads the identity produced by the INSERT just executed on that connection.
					cmd.CommandText = "SELECT @@IDENTITY;";
					_invoiceCreditLineID.CurrentValue = _serverConnection.ExecuteScalarAsString(cmd);
				}
			}

			// Runs only after a successful execution, making any following Update call a no-op
			// until another setter reports a change.
			_dataRowState = System.Data.DataRowState.Unchanged;
		}

		/// <summary>
		/// The single point where fields enter _fields, so an override can wrap or filter
		/// registration.
		/// </summary>
		protected virtual void OnAddingDataFieldToCollection(DataField field)
		{
			_fields.Add(field);
		}

		/// <summary>
		/// The order here is the order ValidateField visits the fields, and therefore the order of
		/// the entries inside a thrown AvValidationException.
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
		/// Collects every rule failure across all fields instead of stopping at the first, then
		/// throws once. Only string and DateTime fields are checked, so int and double fields
		/// always pass.
		/// </summary>
		protected virtual void ValidateField()
		{
			bool hasMissingData = false;
			var exceptions = new System.Collections.Generic.List<AvDataException>();

			foreach (DataField field in _fields)
			{
				//Null Test
				if (!field.Nullable)
				{
					if (field.DataType == typeof(string))
					{
						// Trimming makes a whitespace-only value such as "   " count as missing,
						// just like an empty string.
						if (field.CurrentValue.ToString().Trim() == string.Empty)
						{
							hasMissingData = true;
							exceptions.Add(new AvMissingDataException(field));
						}
					}
                    else if (field.DataType == typeof(DateTime))
					{
						// For a non-nullable date, a value that MyDateTime.IsMinValue flags is
						// recorded as invalid rather than missing.
						if (MyDateTime.IsMinValue((DateTime)field.CurrentValue))
						{
							hasMissingData = true;
							exceptions.Add(new AvInvalidDataException(field));
						}
					}
				}

				//Length Test
				if (field.DataType == typeof(string) && field.MaxLength != -1 && field.CurrentValue.ToString().Length > field.MaxLength)
				{
					// Length overflow sets the same flag as missing data. It is tested for
					// nullable strings too: a 61-character SageNominalDescr fails even though the
					// field is nullable.
					hasMissingData = true;
					exceptions.Add(new AvDataOverflowException(field));
				}
			}

			if (hasMissingData)
			{
				// The operation name is "Update" whether the call came from an insert or an
				// update.
				throw new AvValidationException("Update", PersistentFCPendInvoiceCreditLine.TABLE_NAME, exceptions);
			}
		}

		/// <summary>
		/// Sets every field's starting value, with OriginalValue equal to CurrentValue, plus
		/// nullability and string limits. Strings with no MaxLength line here are checked against
		/// whatever MaxLength they already have.
		/// </summary>
		private void SetDefaults()
		{
			_invoiceCreditLineID.CurrentValue = Convert.ToInt32(0);
			_invoiceCreditLineID.OriginalValue = _invoiceCreditLineID.CurrentValue;
			// IsIdentity is set false on every field, including this key.
			_invoiceCreditLineID.Nullable = false;
			_invoiceCreditLineID.IsIdentity = false;
			_invoiceCreditID.CurrentValue = Convert.ToInt32(0);
			_invoiceCreditID.OriginalValue = _invoiceCreditID.CurrentValue;
			_invoiceCreditID.Nullable = false;
			_invoiceCreditID.IsIdentity = false;
			_lineNumber.CurrentValue = Convert.ToInt16(0);
			_lineNumber.OriginalValue = _lineNumber.CurrentValue;
			_lineNumber.Nullable = false;
			_lineNumber.IsIdentity = false;
			_productMappingID.CurrentValue = Convert.ToInt32(0);
			_productMappingID.OriginalValue = _productMappingID.CurrentValue;
			_productMappingID.Nullable = false;
			_productMappingID.IsIdentity = false;
			_productCode.CurrentValue = Convert.ToString(string.Empty);
			_productCode.OriginalValue = _productCode.CurrentValue;
			_productCode.Nullable = false;
			_productCode.IsIdentity = false;
			_productCode.MaxLength = 20;
			_productDescription.CurrentValue = Convert.ToString(string.Empty);
			_productDescription.OriginalValue = _productDescription.CurrentValue;
			_productDescription.Nullable = false;
			_productDescription.IsIdentity = false;
			_productDescription.MaxLength = 60;
			_lineQuantity.CurrentValue = Convert.ToDouble(0);
			_lineQuantity.OriginalValue = _lineQuantity.CurrentValue;
			_lineQuantity.Nullable = false;
			_lineQuantity.IsIdentity = false;
			_unitPrice.CurrentValue = Convert.ToDouble(0);
			_unitPrice.OriginalValue = _unitPrice.CurrentValue;
			_unitPrice.Nullable = false;
			_unitPrice.IsIdentity = false;
			_lineNetValue.CurrentValue = Convert.ToDouble(0);
			_lineNetValue.OriginalValue = _lineNetValue.CurrentValue;
			_lineNetValue.Nullable = false;
			_lineNetValue.IsIdentity = false;
			_lineDiscountValue.CurrentValue = Convert.ToDouble(0);
			_lineDiscountValue.OriginalValue = _lineDiscountValue.CurrentValue;
			_lineDiscountValue.Nullable = true;
			_lineDiscountValue.IsIdentity = false;
			_taxRate.CurrentValue = Convert.ToDouble(0);
			_taxRate.OriginalValue = _taxRate.CurrentValue;
			_taxRate.Nullable = false;
			_taxRate.IsIdentity = false;
			_lineTaxValue.CurrentValue = Convert.ToDouble(0);
			_lineTaxValue.OriginalValue = _lineTaxValue.CurrentValue;
			_lineTaxValue.Nullable = true;
			_lineTaxValue.IsIdentity = false;
			_sageTaxCode.CurrentValue = Convert.ToString(string.Empty);
			_sageTaxCode.OriginalValue = _sageTaxCode.CurrentValue;
			_sageTaxCode.Nullable = false;
			_sageTaxCode.IsIdentity = false;
			_sageTaxCode.MaxLength = 3;
			_sageNominalCode.CurrentValue = Convert.ToString(string.Empty);
			_sageNominalCode.OriginalValue = _sageNominalCode.CurrentValue;
			_sageNominalCode.Nullable = false;
			_sageNominalCode.IsIdentity = false;
			_sageNominalCode.MaxLength = 8;
			_sageNominalDescr.CurrentValue = Convert.ToString(string.Empty);
			_sageNominalDescr.OriginalValue = _sageNominalDescr.CurrentValue;
			_sageNominalDescr.Nullable = true;
			_sageNominalDescr.IsIdentity = false;
			_sageNominalDescr.MaxLength = 60;
			_sageDepartment.CurrentValue = Convert.ToString(string.Empty);
			_sageDepartment.OriginalValue = _sageDepartment.CurrentValue;
			_sageDepartment.Nullable = false;
			_sageDepartment.IsIdentity = false;
			_sageDepartment.MaxLength = 3;
			_loginName.CurrentValue = Convert.ToString(string.Empty);
			_loginName.OriginalValue = _loginName.CurrentValue;
			_loginName.Nullable = false;
			_loginName.IsIdentity = false;
			_loginName.MaxLength = 30;
			// The default timestamp is the time the object was built, not the time it is saved,
			// unless a caller sets RecordTimeStamp again.
			_recordTimeStamp.CurrentValue = Convert.ToDateTime(System.DateTime.Now);
			_recordTimeStamp.OriginalValue = _recordTimeStamp.CurrentValue;
			_recordTimeStamp.Nullable = false;
			_recordTimeStamp.IsIdentity = false;
			_taxMappingID.CurrentValue = Convert.ToInt32(0);
			_taxMappingID.OriginalValue = _taxMappingID.CurrentValue;
			_taxMappingID.Nullable = false;
			_taxMappingID.IsIdentity = false;
			_originalSageNominalCode.CurrentValue = Convert.ToString(string.Empty);
			_originalSageNominalCode.OriginalValue = _originalSageNominalCode.CurrentValue;
			_originalSageNominalCode.Nullable = true;
			_originalSageNominalCode.IsIdentity = false;
			_originalSageNominalCode.MaxLength = 8;
		}

		/// <summary>
		/// Builds the INSERT by appending one quoted literal per column in the same order as the
		/// column list. Each string goes through FormatSQLString and the timestamp through
		/// FormatSQLDate.
		/// </summary>
		private void InitInsertCommand(System.Data.OleDb.OleDbCommand cmd)
		{
			string insertStatement = @"INSERT INTO FCPendInvoiceCreditLine (InvoiceCreditID,LineNumber,ProductMappingID,ProductCode,ProductDescription,LineQuantity,UnitPrice,LineNetValue,LineDiscountValue,TaxRate,LineTaxValue,SageTaxCode,SageNominalCode,SageNominalDescr,SageDepartment,LoginName,RecordTimeStamp,TaxMappingID,OriginalSageNominalCode) Values (";
			// Only the first value has no leading comma. For example, InvoiceCreditID 7 then
			// LineNumber 3 gives Values ('7','3'.
			insertStatement = string.Format("{0}'{1}'", insertStatement, _invoiceCreditID.CurrentValue.ToString());
			insertStatement = string.Format("{0},'{1}'", insertStatement, _lineNumber.CurrentValue.ToString());
			insertStatement = string.Format("{0},'{1}'", insertStatement, _productMappingID.CurrentValue.ToString());
			// CurrentValue is an object, so this call goes to the object overload, which turns
			// null into an empty string.
			insertStatement = string.Format("{0},'{1}'", insertStatement, FormatSQLString(_productCode.CurrentValue));
			insertStatement = string.Format("{0},'{1}'", insertStatement, FormatSQLString(_productDescription.CurrentValue));
			insertStatement = string.Format("{0},'{1}'", insertStatement, _lineQuantity.CurrentValue.ToString());
			insertStatement = string.Format("{0},'{1}'", insertStatement, _unitPrice.CurrentValue.ToString());
			insertStatement = string.Format("{0},'{1}'", insertStatement, _lineNetValue.CurrentValue.ToString());
			insertStatement = string.Format("{0},'{1}'", insertStatement, _lineDiscountValue.CurrentValue.ToString());
			insertStatement = string.Format("{0},'{1}'", insertStatement, _taxRate.CurrentValue.ToString());
			insertStatement = string.Format("{0},'{1}'", insertStatement, _lineTaxValue.CurrentValue.ToString());
			insertStatement = string.Format("{0},'{1}'", insertStatement, FormatSQLString(_sageTaxCode.CurrentValue));
			insertStatement = string.Format("{0},'{1}'", insertStatement, FormatSQLString(_sageNominalCode.CurrentValue));
			insertStatement = string.Format("{0},'{1}'", insertStatement, FormatSQLString(_sageNominalDescr.CurrentValue));
			insertStatement = string.Format("{0},'{1}'", insertStatement, FormatSQLString(_sageDepartment.CurrentValue));
			insertStatement = string.Format("{0},'{1}'", insertStatement, FormatSQLString(_loginName.CurrentValue));
			// The timestamp is written as a quoted yyyy-MM-dd HH:mm:ss literal.
			insertStatement = string.Format("{0},'{1}'", insertStatement, FormatSQLDate(_recordTimeStamp.CurrentValue));
			insertStatement = string.Format("{0},'{1}'", insertStatement, _taxMappingID.CurrentValue.ToString());
			insertStatement = string.Format("{0},'{1}'", insertStatement, FormatSQLString(_originalSageNominalCode.CurrentValue));
			// Closes the Values list; the statement has no trailing semicolon.
			insertStatement += ")";
			cmd.CommandText = insertStatement;
		}

		/// <summary>
		/// Writes every column, not only those marked IsDirty, so the row is rewritten entirely
		/// from the current values.
		/// </summary>
		private void InitUpdateCommand(System.Data.OleDb.OleDbCommand cmd)
		{
			string updateStatement = "UPDATE FCPendInvoiceCreditLine";
			updateStatement = string.Format("{0} Set InvoiceCreditID='{1}'", updateStatement, _invoiceCreditID.CurrentValue.ToString());
			updateStatement = string.Format("{0}, LineNumber='{1}'", updateStatement, _lineNumber.CurrentValue.ToString());
			updateStatement = string.Format("{0}, ProductMappingID='{1}'", updateStatement, _productMappingID.CurrentValue.ToString());
			updateStatement = string.Format("{0}, ProductCode='{1}'", updateStatement, FormatSQLString(_productCode.CurrentValue));
			updateStatement = string.Format("{0}, ProductDescription='{1}'", updateStatement, FormatSQLString(_productDescription.CurrentValue));
			updateStatement = string.Format("{0}, LineQuantity='{1}'", updateStatement, _lineQuantity.CurrentValue.ToString());
			updateStatement = string.Format("{0}, UnitPrice='{1}'", updateStatement, _unitPrice.CurrentValue.ToString());
			updateStatement = string.Format("{0}, LineNetValue='{1}'", updateStatement, _lineNetValue.CurrentValue.ToString());
			updateStatement = string.Format("{0}, LineDiscountValue='{1}'", updateStatement, _lineDiscountValue.CurrentValue.ToString());
			updateStatement = string.Format("{0}, TaxRate='{1}'", updateStatement, _taxRate.CurrentValue.ToString());
			updateStatement = string.Format("{0}, LineTaxValue='{1}'", updateStatement, _lineTaxValue.CurrentValue.ToString());
			updateStatement = string.Format("{0}, SageTaxCode='{1}'", updateStatement, FormatSQLString(_sageTaxCode.CurrentValue));
			updateStatement = string.Format("{0}, SageNominalCode='{1}'", updateStatement, FormatSQLString(_sageNominalCode.CurrentValue));
			updateStatement = string.Format("{0}, SageNominalDescr='{1}'", updateStatement, FormatSQLString(_sageNominalDescr.CurrentValue));
			updateStatement = string.Format("{0}, SageDepartment='{1}'", updateStatement, FormatSQLString(_sageDepartment.CurrentValue));
			updateStatement = string.Format("{0}, LoginName='{1}'", updateStatement, FormatSQLString(_loginName.CurrentValue));
			updateStatement = string.Format("{0}, RecordTimeStamp='{1}'", updateStatement, FormatSQLDate(_recordTimeStamp.CurrentValue));
			updateStatement = string.Format("{0}, TaxMappingID='{1}'", updateStatement, _taxMappingID.CurrentValue.ToString());
			updateStatement = string.Format("{0}, OriginalSageNominalCode='{1}'", updateStatement, FormatSQLString(_originalSageNominalCode.CurrentValue));
			// The key is appended without quotes, so for key 42 the statement ends with where
			// InvoiceCreditLineID=42.
			updateStatement = string.Format("{0} where InvoiceCreditLineID={1}", updateStatement, _invoiceCreditLineID.CurrentValue.ToString());
			cmd.CommandText = updateStatement;
		}

		/// <summary>
		/// For key 42 this produces Delete from [FCPendInvoiceCreditLine] where
		/// InvoiceCreditLineID=42.
		/// </summary>
		private void InitDeleteCommand(System.Data.OleDb.OleDbCommand cmd)
		{
			string deleteStatement = "Delete from {0} where {1}={2}";
			deleteStatement = string.Format(deleteStatement, PersistentFCPendInvoiceCreditLine.TABLE_NAME, PersistentFCPendInvoiceCreditLine.FIELD_INVOICECREDITLINEID, _invoiceCreditLineID.CurrentValue.ToString());
			cmd.CommandText = deleteStatement;
		}

		private string FormatSQLDate(object date)
		{
			// Accepts any object that Convert.ToDateTime can handle, including the boxed DateTime
			// stored in the field.
			DateTime dt = Convert.ToDateTime(date);

			// Uses a 24-hour clock and drops fractions of a second; a time of 2:05:09.750 PM
			// becomes 14:05:09.
			return dt.ToString("yyyy-MM-dd HH:mm:ss");

		}

        private string FormatSQLString(object value)
        {
            // A null value becomes an empty string, so the statement receives '' for that column.
            if (value == null)
            {
                return "";
            }
            // value.ToString() is typed as string, so this call resolves to the string overload
            // below and not back to this one.
            return FormatSQLString(value.ToString());
        }

        private string FormatSQLString(string value)
        {
            // Doubles each single quote so the value stays inside its quoted literal; for example,
            // Kid's pack becomes Kid''s pack.
            value = value.Replace("'", "''");

            return value;
        }
	}
}
