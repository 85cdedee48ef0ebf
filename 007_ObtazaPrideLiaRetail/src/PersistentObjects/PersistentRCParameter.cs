/*
 * Maps one row of the RCParameter table onto an object and writes it back through OleDb. Each
 * column is held in a DataField, and its typed property converts the stored value on read and
 * records changes on write. Populate loads values from a data reader and marks the object
 * unchanged. Update then picks an INSERT, UPDATE or DELETE from _dataRowState, checks the fields
 * first for inserts and updates, and runs the statement on the connection and transaction held by
 * _serverConnection. The constructor must register the fields before SetDefaults gives them their
 * starting values, nullability and length limits, because ValidateField reads exactly those
 * settings.
 */
using System;
using System.Data;
using System.Data.OleDb;
using Obtaza.Data.Core;

namespace Obtaza.PrideLia.Retail.PersistentObjects {
	/// <summary>
	/// Manages RCParameter.
	/// </summary>
	public class PersistentRCParameter : OleDbBaseDataObject {
		/// <summary>
		/// The bracketed name is used by the DELETE statement and is passed to the validation
		/// exception. The INSERT and UPDATE statements write the table name literally instead.
		/// </summary>
		public const string TABLE_NAME = "[RCParameter]";
		/// <summary>
		/// Each FIELD_ constant does three jobs: it is the reader column name in Populate, the
		/// field name given to DataStateChanged, and the suffix of the OleDb parameter name.
		/// </summary>
		public const string FIELD_PARAMETERID = "ParameterID";
		public const string FIELD_IMPORTPATH = "ImportPath";
		public const string FIELD_EXPORTPATH = "ExportPath";
		public const string FIELD_ARCHIVEPATH = "ArchivePath";
		public const string FIELD_LOGPATH = "LogPath";
		public const string FIELD_CUSTOMERACCOUNTNUMBER = "CustomerAccountNumber";
		public const string FIELD_TILLDIFFERENCENOMINAL = "TillDifferenceNominal";
		public const string FIELD_NARRATIVEPREFIX = "NarrativePrefix";
		public const string FIELD_SPLITCASHLODGEMENT = "SplitCashLodgement";
		public const string FIELD_CASHINTEGRATIONCODE = "CashIntegrationCode";
		public const string FIELD_CASHINTEGRATIONCURRENCY = "CashIntegrationCurrency";
		public const string FIELD_MCDVPNENABLED = "McDVPNEnabled";
		public const string FIELD_MCDVPNUSEDISCOVERY = "McDVPNUseDiscovery";
		public const string FIELD_MCDVPNIPADDRESS = "McDVPNIPAddress";
		public const string FIELD_MCDVPNUSERDOMAIN = "McDVPNUserDomain";
		public const string FIELD_MCDVPNUSERNAME = "McDVPNUserName";
		public const string FIELD_MCDVPNUSERPASSWORD = "McDVPNUserPassword";
		public const string FIELD_LOGINNAME = "LoginName";
		public const string FIELD_RECORDTIMESTAMP = "RecordTimeStamp";
		public const string FIELD_STARTDATE = "StartDate";

		/// <summary>
		/// Each DataField records its column name and .NET type, and ValidateField branches on that
		/// type. Only _parameterID passes true as the third constructor argument.
		/// </summary>
		protected DataField _parameterID = new DataField(FIELD_PARAMETERID, typeof (int), true);
		protected DataField _importPath = new DataField(FIELD_IMPORTPATH, typeof (string), false);
		protected DataField _exportPath = new DataField(FIELD_EXPORTPATH, typeof (string), false);
		protected DataField _archivePath = new DataField(FIELD_ARCHIVEPATH, typeof (string), false);
		protected DataField _logPath = new DataField(FIELD_LOGPATH, typeof (string), false);
		protected DataField _customerAccountNumber = new DataField(FIELD_CUSTOMERACCOUNTNUMBER, typeof (string), false);
		protected DataField _tillDifferenceNominal = new DataField(FIELD_TILLDIFFERENCENOMINAL, typeof (string), false);
		protected DataField _narrativePrefix = new DataField(FIELD_NARRATIVEPREFIX, typeof (string), false);
		/// <summary>
		/// Boolean fields get no null or length check in ValidateField, because it only tests
		/// string and DateTime fields.
		/// </summary>
		protected DataField _splitCashLodgement = new DataField(FIELD_SPLITCASHLODGEMENT, typeof (bool), false);
		protected DataField _cashIntegrationCode = new DataField(FIELD_CASHINTEGRATIONCODE, typeof (string), false);
		protected DataField _cashIntegrationCurrency = new DataField(FIELD_CASHINTEGRATIONCURRENCY, typeof (string), false);
		protected DataField _mcDVPNEnabled = new DataField(FIELD_MCDVPNENABLED, typeof (bool), false);
		protected DataField _mcDVPNUseDiscovery = new DataField(FIELD_MCDVPNUSEDISCOVERY, typeof (bool), false);
		protected DataField _mcDVPNIPAddress = new DataField(FIELD_MCDVPNIPADDRESS, typeof (string), false);
		protected DataField _mcDVPNUserDomain = new DataField(FIELD_MCDVPNUSERDOMAIN, typeof (string), false);
		protected DataField _mcDVPNUserName = new DataField(FIELD_MCDVPNUSERNAME, typeof (string), false);
		protected DataField _mcDVPNUserPassword = new DataField(FIELD_MCDVPNUSERPASSWORD, typeof (string), false);
		protected DataField _loginName = new DataField(FIELD_LOGINNAME, typeof (string), false);
		/// <summary>
		/// SetDefaults fills this with DateTime.Now when the object is built, so a new row passes
		/// the non-nullable date check unless the value is changed.
		/// </summary>
		protected DataField _recordTimeStamp = new DataField(FIELD_RECORDTIMESTAMP, typeof (DateTime), false);
		/// <summary>
		/// Defaults to MyDateTime.MinValue but is marked nullable, so that minimum value does not
		/// fail validation.
		/// </summary>
		protected DataField _startDate = new DataField(FIELD_STARTDATE, typeof (DateTime), false);




		///<summary>
		/// Constructor.
		///</summary>
		public PersistentRCParameter() {
			//Configuring the Field Collections.
			InitializeDataFieldCollection();
			//SetDefault the values.
			SetDefaults();
		}
     
		public int ParameterID {
			get {
				// CurrentValue may hold the raw reader value, a default Int32, or the string
				// stored after an insert, so the getter converts each time; a string such as "42"
				// becomes 42.
				return Convert.ToInt32(_parameterID.CurrentValue);
			}
			set {
				// The old value is compared before it is overwritten, so DataStateChanged only
				// fires when the value really changes. Setting 5 over 5 raises no state change.
				if (Convert.ToInt32(_parameterID.CurrentValue) != value)
					DataStateChanged(System.Data.DataRowState.Modified, FIELD_PARAMETERID);
				_parameterID.CurrentValue = Convert.ToInt32(value);
				// IsDirty is set even when the new value equals the old one, so it marks
				// "assigned" rather than "different".
				_parameterID.IsDirty = true;
			}
		}
        
          
		/// <summary>
		/// String properties all follow this pattern: the getter turns the stored object into a
		/// string, and the setter compares, reports a change and then stores the value. The limits
		/// on these values are checked later in ValidateField, not here.
		/// </summary>
		public string ImportPath {
			get {
				// A DBNull column is skipped by Populate, so after a load this returns the empty
				// string set by SetDefaults instead of a null marker.
				return Convert.ToString(_importPath.CurrentValue);
			}
			set {
				if (Convert.ToString(_importPath.CurrentValue) != value)
					DataStateChanged(System.Data.DataRowState.Modified, FIELD_IMPORTPATH);
				_importPath.CurrentValue = Convert.ToString(value);
				_importPath.IsDirty = true;
			}
		}
        
          
		public string ExportPath {
			get {
				return Convert.ToString(_exportPath.CurrentValue);
			}
			set {
				if (Convert.ToString(_exportPath.CurrentValue) != value)
					DataStateChanged(System.Data.DataRowState.Modified, FIELD_EXPORTPATH);
				_exportPath.CurrentValue = Convert.ToString(value);
				_exportPath.IsDirty = true;
			}
		}
        
          
		public string ArchivePath {
			get {
				return Convert.ToString(_archivePath.CurrentValue);
			}
			set {
				if (Convert.ToString(_archivePath.CurrentValue) != value)
					DataStateChanged(System.Data.DataRowState.Modified, FIELD_ARCHIVEPATH);
				_archivePath.CurrentValue = Convert.ToString(value);
				_archivePath.IsDirty = true;
			}
		}
        
          
		public string LogPath {
			get {
				return Convert.ToString(_logPath.CurrentValue);
			}
			set {
				if (Convert.ToString(_logPath.CurrentValue) != value)
					DataStateChanged(System.Data.DataRowState.Modified, FIELD_LOGPATH);
				_logPath.CurrentValue = Convert.ToString(value);
				_logPath.IsDirty = true;
			}
		}
        
          
		public string CustomerAccountNumber {
			get {
				return Convert.ToString(_customerAccountNumber.CurrentValue);
			}
			set {
				if (Convert.ToString(_customerAccountNumber.CurrentValue) != value)
					DataStateChanged(System.Data.DataRowState.Modified, FIELD_CUSTOMERACCOUNTNUMBER);
				_customerAccountNumber.CurrentValue = Convert.ToString(value);
				_customerAccountNumber.IsDirty = true;
			}
		}
        
          
		/// <summary>
		/// TillDifferenceNominal is nullable with an 8-character limit, so an empty value passes
		/// ValidateField but nine characters would raise an overflow error.
		/// </summary>
		public string TillDifferenceNominal {
			get {
				return Convert.ToString(_tillDifferenceNominal.CurrentValue);
			}
			set {
				if (Convert.ToString(_tillDifferenceNominal.CurrentValue) != value)
					DataStateChanged(System.Data.DataRowState.Modified, FIELD_TILLDIFFERENCENOMINAL);
				_tillDifferenceNominal.CurrentValue = Convert.ToString(value);
				_tillDifferenceNominal.IsDirty = true;
			}
		}
        
          
		public string NarrativePrefix {
			get {
				return Convert.ToString(_narrativePrefix.CurrentValue);
			}
			set {
				if (Convert.ToString(_narrativePrefix.CurrentValue) != value)
					DataStateChanged(System.Data.DataRowState.Modified, FIELD_NARRATIVEPREFIX);
				_narrativePrefix.CurrentValue = Convert.ToString(value);
				_narrativePrefix.IsDirty = true;
			}
		}
        
          
		/// <summary>
		/// Boolean properties use Convert.ToBoolean, which accepts whatever boolean-compatible
		/// object the reader returned for the column.
		/// </summary>
		public bool SplitCashLodgement {
			get {
				return Convert.ToBoolean(_splitCashLodgement.CurrentValue);
			}
			set {
				if (Convert.ToBoolean(_splitCashLodgement.CurrentValue) != value)
					DataStateChanged(System.Data.DataRowState.Modified, FIELD_SPLITCASHLODGEMENT);
				_splitCashLodgement.CurrentValue = Convert.ToBoolean(value);
				_splitCashLodgement.IsDirty = true;
			}
		}
        
          
		public string CashIntegrationCode {
			get {
				return Convert.ToString(_cashIntegrationCode.CurrentValue);
			}
			set {
				if (Convert.ToString(_cashIntegrationCode.CurrentValue) != value)
					DataStateChanged(System.Data.DataRowState.Modified, FIELD_CASHINTEGRATIONCODE);
				_cashIntegrationCode.CurrentValue = Convert.ToString(value);
				_cashIntegrationCode.IsDirty = true;
			}
		}
        
          
		/// <summary>
		/// CashIntegrationCurrency allows at most 3 characters, so "EUR" passes and "EURO" fails
		/// validation.
		/// </summary>
		public string CashIntegrationCurrency {
			get {
				return Convert.ToString(_cashIntegrationCurrency.CurrentValue);
			}
			set {
				if (Convert.ToString(_cashIntegrationCurrency.CurrentValue) != value)
					DataStateChanged(System.Data.DataRowState.Modified, FIELD_CASHINTEGRATIONCURRENCY);
				_cashIntegrationCurrency.CurrentValue = Convert.ToString(value);
				_cashIntegrationCurrency.IsDirty = true;
			}
		}
        
          
		public bool McDVPNEnabled {
			get {
				return Convert.ToBoolean(_mcDVPNEnabled.CurrentValue);
			}
			set {
				if (Convert.ToBoolean(_mcDVPNEnabled.CurrentValue) != value)
					DataStateChanged(System.Data.DataRowState.Modified, FIELD_MCDVPNENABLED);
				_mcDVPNEnabled.CurrentValue = Convert.ToBoolean(value);
				_mcDVPNEnabled.IsDirty = true;
			}
		}
        
          
		public bool McDVPNUseDiscovery {
			get {
				return Convert.ToBoolean(_mcDVPNUseDiscovery.CurrentValue);
			}
			set {
				if (Convert.ToBoolean(_mcDVPNUseDiscovery.CurrentValue) != value)
					DataStateChanged(System.Data.DataRowState.Modified, FIELD_MCDVPNUSEDISCOVERY);
				_mcDVPNUseDiscovery.CurrentValue = Convert.ToBoolean(value);
				_mcDVPNUseDiscovery.IsDirty = true;
			}
		}
        
          
		public string McDVPNIPAddress {
			get {
				return Convert.ToString(_mcDVPNIPAddress.CurrentValue);
			}
			set {
				if (Convert.ToString(_mcDVPNIPAddress.CurrentValue) != value)
					DataStateChanged(System.Data.DataRowState.Modified, FIELD_MCDVPNIPADDRESS);
				_mcDVPNIPAddress.CurrentValue = Convert.ToString(value);
				_mcDVPNIPAddress.IsDirty = true;
			}
		}
        
          
		public string McDVPNUserDomain {
			get {
				return Convert.ToString(_mcDVPNUserDomain.CurrentValue);
			}
			set {
				if (Convert.ToString(_mcDVPNUserDomain.CurrentValue) != value)
					DataStateChanged(System.Data.DataRowState.Modified, FIELD_MCDVPNUSERDOMAIN);
				_mcDVPNUserDomain.CurrentValue = Convert.ToString(value);
				_mcDVPNUserDomain.IsDirty = true;
			}
		}
        
          
		public string McDVPNUserName {
			get {
				return Convert.ToString(_mcDVPNUserName.CurrentValue);
			}
			set {
				if (Convert.ToString(_mcDVPNUserName.CurrentValue) != value)
					DataStateChanged(System.Data.DataRowState.Modified, FIELD_MCDVPNUSERNAME);
				_mcDVPNUserName.CurrentValue = Convert.ToString(value);
				_mcDVPNUserName.IsDirty = true;
			}
		}
        
          
		/// <summary>
		/// Stored and written as a plain string like every other text column, with a 60-character
		/// limit checked on save.
		/// </summary>
		public string McDVPNUserPassword {
			get {
				return Convert.ToString(_mcDVPNUserPassword.CurrentValue);
			}
			set {
				if (Convert.ToString(_mcDVPNUserPassword.CurrentValue) != value)
					DataStateChanged(System.Data.DataRowState.Modified, FIELD_MCDVPNUSERPASSWORD);
				_mcDVPNUserPassword.CurrentValue = Convert.ToString(value);
				_mcDVPNUserPassword.IsDirty = true;
			}
		}
        
          
		/// <summary>
		/// LoginName is one of the non-nullable strings, so it must hold at least one non-space
		/// character before Update will insert or modify the row.
		/// </summary>
		public string LoginName {
			get {
				return Convert.ToString(_loginName.CurrentValue);
			}
			set {
				if (Convert.ToString(_loginName.CurrentValue) != value)
					DataStateChanged(System.Data.DataRowState.Modified, FIELD_LOGINNAME);
				_loginName.CurrentValue = Convert.ToString(value);
				_loginName.IsDirty = true;
			}
		}
        
          
		/// <summary>
		/// DateTime values are compared by exact value, so a difference of a single tick counts as
		/// a modification.
		/// </summary>
		public DateTime RecordTimeStamp {
			get {
				return Convert.ToDateTime(_recordTimeStamp.CurrentValue);
			}
			set {
				if (Convert.ToDateTime(_recordTimeStamp.CurrentValue) != value)
					DataStateChanged(System.Data.DataRowState.Modified, FIELD_RECORDTIMESTAMP);
				_recordTimeStamp.CurrentValue = Convert.ToDateTime(value);
				_recordTimeStamp.IsDirty = true;
			}
		}
        
          
		/// <summary>
		/// A StartDate left at its default is sent to the database as MyDateTime.MinValue by both
		/// INSERT and UPDATE.
		/// </summary>
		public DateTime StartDate {
			get {
				return Convert.ToDateTime(_startDate.CurrentValue);
			}
			set {
				if (Convert.ToDateTime(_startDate.CurrentValue) != value)
					DataStateChanged(System.Data.DataRowState.Modified, FIELD_STARTDATE);
				_startDate.CurrentValue = Convert.ToDateTime(value);
				_startDate.IsDirty = true;
			}
		}




		/// <summary>
		/// Populates the data of this object from OleDbDataReader.
		/// </summary>
		/// <param name="reader"></param>
		protected override void Populate(OleDbDataReader reader) {
			// Using DataReader we populate the values to the properties.
			if (reader[FIELD_PARAMETERID] != DBNull.Value) {
				// Current and Original both take the reader's value, so a freshly loaded field
				// shows no pending change. A DBNull column skips this step and keeps the
				// SetDefaults value.
				_parameterID.CurrentValue = reader[FIELD_PARAMETERID];
				_parameterID.OriginalValue = reader[FIELD_PARAMETERID];
			}
			// Columns are looked up by name, so the query feeding Populate must return every
			// column named here. OleDbDataReader throws IndexOutOfRangeException for a missing
			// name.
			if (reader[FIELD_IMPORTPATH] != DBNull.Value) {
				_importPath.CurrentValue = reader[FIELD_IMPORTPATH];
				_importPath.OriginalValue = reader[FIELD_IMPORTPATH];
			}
			if (reader[FIELD_EXPORTPATH] != DBNull.Value) {
				_exportPath.CurrentValue = reader[FIELD_EXPORTPATH];
				_exportPath.OriginalValue = reader[FIELD_EXPORTPATH];
			}
			if (reader[FIELD_ARCHIVEPATH] != DBNull.Value) {
				_archivePath.CurrentValue = reader[FIELD_ARCHIVEPATH];
				_archivePath.OriginalValue = reader[FIELD_ARCHIVEPATH];
			}
			if (reader[FIELD_LOGPATH] != DBNull.Value) {
				_logPath.CurrentValue = reader[FIELD_LOGPATH];
				_logPath.OriginalValue = reader[FIELD_LOGPATH];
			}
			if (reader[FIELD_CUSTOMERACCOUNTNUMBER] != DBNull.Value) {
				_customerAccountNumber.CurrentValue = reader[FIELD_CUSTOMERACCOUNTNUMBER];
				_customerAccountNumber.OriginalValue = reader[FIELD_CUSTOMERACCOUNTNUMBER];
			}
			if (reader[FIELD_TILLDIFFERENCENOMINAL] != DBNull.Value) {
				_tillDifferenceNominal.CurrentValue = reader[FIELD_TILLDIFFERENCENOMINAL];
				_tillDifferenceNominal.OriginalValue = reader[FIELD_TILLDIFFERENCENOMINAL];
			}
			if (reader[FIELD_NARRATIVEPREFIX] != DBNull.Value) {
				_narrativePrefix.CurrentValue = reader[FIELD_NARRATIVEPREFIX];
				_narrativePrefix.OriginalValue = reader[FIELD_NARRATIVEPREFIX];
			}
			if (reader[FIELD_SPLITCASHLODGEMENT] != DBNull.Value) {
				_splitCashLodgement.CurrentValue = reader[FIELD_SPLITCASHLODGEMENT];
				_splitCashLodgement.OriginalValue = reader[FIELD_SPLITCASHLODGEMENT];
			}
			if (reader[FIELD_CASHINTEGRATIONCODE] != DBNull.Value) {
				_cashIntegrationCode.CurrentValue = reader[FIELD_CASHINTEGRATIONCODE];
				_cashIntegrationCode.OriginalValue = reader[FIELD_CASHINTEGRATIONCODE];
			}
			if (reader[FIELD_CASHINTEGRATIONCURRENCY] != DBNull.Value) {
				_cashIntegrationCurrency.CurrentValue = reader[FIELD_CASHINTEGRATIONCURRENCY];
				_cashIntegrationCurrency.OriginalValue = reader[FIELD_CASHINTEGRATIONCURRENCY];
			}
			if (reader[FIELD_MCDVPNENABLED] != DBNull.Value) {
				_mcDVPNEnabled.CurrentValue = reader[FIELD_MCDVPNENABLED];
				_mcDVPNEnabled.OriginalValue = reader[FIELD_MCDVPNENABLED];
			}
			if (reader[FIELD_MCDVPNUSEDISCOVERY] != DBNull.Value) {
				_mcDVPNUseDiscovery.CurrentValue = reader[FIELD_MCDVPNUSEDISCOVERY];
				_mcDVPNUseDiscovery.OriginalValue = reader[FIELD_MCDVPNUSEDISCOVERY];
			}
			if (reader[FIELD_MCDVPNIPADDRESS] != DBNull.Value) {
				_mcDVPNIPAddress.CurrentValue = reader[FIELD_MCDVPNIPADDRESS];
				_mcDVPNIPAddress.OriginalValue = reader[FIELD_MCDVPNIPADDRESS];
			}
			if (reader[FIELD_MCDVPNUSERDOMAIN] != DBNull.Value) {
				_mcDVPNUserDomain.CurrentValue = reader[FIELD_MCDVPNUSERDOMAIN];
				_mcDVPNUserDomain.OriginalValue = reader[FIELD_MCDVPNUSERDOMAIN];
			}
			if (reader[FIELD_MCDVPNUSERNAME] != DBNull.Value) {
				_mcDVPNUserName.CurrentValue = reader[FIELD_MCDVPNUSERNAME];
				_mcDVPNUserName.OriginalValue = reader[FIELD_MCDVPNUSERNAME];
			}
			if (reader[FIELD_MCDVPNUSERPASSWORD] != DBNull.Value) {
				_mcDVPNUserPassword.CurrentValue = reader[FIELD_MCDVPNUSERPASSWORD];
				_mcDVPNUserPassword.OriginalValue = reader[FIELD_MCDVPNUSERPASSWORD];
			}
			if (reader[FIELD_LOGINNAME] != DBNull.Value) {
				_loginName.CurrentValue = reader[FIELD_LOGINNAME];
				_loginName.OriginalValue = reader[FIELD_LOGINNAME];
			}
			if (reader[FIELD_RECORDTIMESTAMP] != DBNull.Value) {
				_recordTimeStamp.CurrentValue = reader[FIELD_RECORDTIMESTAMP];
				_recordTimeStamp.OriginalValue = reader[FIELD_RECORDTIMESTAMP];
			}
			if (reader[FIELD_STARTDATE] != DBNull.Value) {
				_startDate.CurrentValue = reader[FIELD_STARTDATE];
				_startDate.OriginalValue = reader[FIELD_STARTDATE];
			}
			// After a load the object counts as unchanged, so an Update call made straight after
			// Populate returns without touching the database.
			_dataRowState = DataRowState.Unchanged;
		}

		/// <summary>
		/// Updates the database using active transaction.
		/// </summary>
		public override void Update() {
			// No update needed.
			if (_dataRowState == DataRowState.Unchanged)
				return;

			// The command is disposed at the end of the using block. The connection and
			// transaction come from _serverConnection, so they must be open and set before Update
			// is called, and the statement joins whatever transaction the caller started.
			using (OleDbCommand cmd = new OleDbCommand())
			{
   
				// Assigned the active connection for this instance of OleDbConnection.
				cmd.Connection = (System.Data.OleDb.OleDbConnection)_serverConnection.ActiveConnection;
   
				// Defining the OleDb Command Property for this instance of the OleDbConnection
				cmd.CommandType = CommandType.Text;

				// Assigned the active transaction for this instance of OleDbConnection.
				cmd.Transaction = (System.Data.OleDb.OleDbTransaction)_serverConnection.ActiveTransaction;

				// Added and Modified rows are validated before any SQL is built. An
				// AvValidationException therefore leaves the database untouched and keeps the
				// current state.
				if (_dataRowState == DataRowState.Added) {
					ValidateField();
					InitInsertCommand(cmd);
				} else if (_dataRowState == DataRowState.Modified) {
					ValidateField();
					InitUpdateCommand(cmd);
				} else if (_dataRowState == DataRowState.Deleted) {
					// Deletion skips validation because only ParameterID is bound into the
					// statement.
					InitDeleteCommand(cmd);
				}

				// The single statement built above runs here within the active transaction.
				cmd.ExecuteNonQuery();
				// If an auto-number be add to mark it as such.
				if (_dataRowState == DataRowState.Added) {
					// The same command, still on the same connection and transaction, is reused so
					// @@IDENTITY returns the key produced by the INSERT just run. The parameters
					// are cleared because the identity query has no placeholders.
					cmd.Parameters.Clear();
					cmd.CommandText = "SELECT @@IDENTITY;";
					// The new key is stored as the string returned by ExecuteScalarAsString; the
					// ParameterID getter converts it, so "17" reads back as 17.
					_parameterID.CurrentValue = _serverConnection.ExecuteScalarAsString(cmd);
				}
			}

			// This is reached only when the statements did not throw. If any step fails, the row
			// keeps its Added, Modified or Deleted state, so a later Update repeats the same
			// operation.
			_dataRowState = DataRowState.Unchanged;
		}
   
		/// <summary>
		/// This method will execute when the field add to _fields collection.
		/// </summary>
		/// <param name="field"></param>
		protected virtual void OnAddingDataFieldToCollection(DataField field) {
			// A virtual hook that each field passes through on its way into _fields. An override
			// that does not call the base version leaves that field out of validation.
			_fields.Add(field);
		}
   
		/// <summary>
		/// Manage the adding up of fields to _fields collection.
		/// </summary>
		protected void InitializeDataFieldCollection() {
			// Registration order is the order ValidateField visits fields, and so the order in
			// which its errors appear in the collected list.
			OnAddingDataFieldToCollection(_parameterID);
			OnAddingDataFieldToCollection(_importPath);
			OnAddingDataFieldToCollection(_exportPath);
			OnAddingDataFieldToCollection(_archivePath);
			OnAddingDataFieldToCollection(_logPath);
			OnAddingDataFieldToCollection(_customerAccountNumber);
			OnAddingDataFieldToCollection(_tillDifferenceNominal);
			OnAddingDataFieldToCollection(_narrativePrefix);
			OnAddingDataFieldToCollection(_splitCashLodgement);
			OnAddingDataFieldToCollection(_cashIntegrationCode);
			OnAddingDataFieldToCollection(_cashIntegrationCurrency);
			OnAddingDataFieldToCollection(_mcDVPNEnabled);
			OnAddingDataFieldToCollection(_mcDVPNUseDiscovery);
			OnAddingDataFieldToCollection(_mcDVPNIPAddress);
			OnAddingDataFieldToCollection(_mcDVPNUserDomain);
			OnAddingDataFieldToCollection(_mcDVPNUserName);
			OnAddingDataFieldToCollection(_mcDVPNUserPassword);
			OnAddingDataFieldToCollection(_loginName);
			OnAddingDataFieldToCollection(_recordTimeStamp);
			OnAddingDataFieldToCollection(_startDate);
		}
   
		/// <summary>
		/// Validating Field.
		/// 1. All null value will not be pass.
		/// 2. Check if a string is pass it will check the length.
		/// </summary>
		protected virtual void ValidateField() {
			// variable declaration
			bool haveError = false;
   
			// Errors are gathered rather than thrown one at a time, so a single failed save
			// reports every bad field together.
			System.Collections.Generic.List<AvDataException> exx = new System.Collections.Generic.List<AvDataException>();
   
			// Only fields registered in InitializeDataFieldCollection are checked; a DataField
			// declared but never added would escape every rule below.
			foreach (DataField field in _fields) {
				// check for null
				if (!field.Nullable) {
					// Non-nullable int and bool fields fall through both branches, so ParameterID,
					// SplitCashLodgement and the two McDVPN flags are never rejected here.
					if (field.DataType == typeof (string)) {
						// Whitespace is trimmed before the test, so "   " counts as missing just
						// like "". A new object with only defaults fails six times here: the four
						// paths, CustomerAccountNumber and LoginName.
						if (field.CurrentValue.ToString().Trim() == string.Empty) {
							haveError = true;
							exx.Add(new AvMissingDataException(field));
						}
					} else if (field.DataType == typeof (DateTime)) {
						// A non-nullable date left at the library's minimum value is reported as
						// invalid rather than missing. In this class that only applies to
						// RecordTimeStamp, which defaults to the current time.
						if (Obtaza.CodeBase.MyDateTime.IsMinValue(((DateTime)field.CurrentValue))) {
							haveError = true;
							exx.Add(new AvInvalidDataException(field));
						}
					}
				}
    
				// Check for max length.
				if (field.DataType == typeof(string) &&  field.MaxLength != -1) {
					// MaxLength of -1 is treated as "no limit". Length is measured without
					// trimming, so a 9-character CustomerAccountNumber against its limit of 8
					// gives 9 > 8 and an overflow error.
					if (field.CurrentValue.ToString().Length > field.MaxLength) {
						haveError = true;
						exx.Add(new AvDataOverflowException(field));
					}
				}
			}
			// throw all exceptions
			if (haveError) {
				// One exception carries the operation name, the bracketed table name and all
				// collected field errors, so callers can report each failure.
				throw new AvValidationException("Update", TABLE_NAME, exx);
			}		
		}

		/// <summary>
		/// Manage the Default values for the fields.
		/// </summary>
		private void SetDefaults() {
			// Each field starts with Original equal to Current, so defaults alone are not pending
			// changes. Nullable, IsIdentity and MaxLength are set here and are what ValidateField
			// enforces.
			_parameterID.CurrentValue = Convert.ToInt32(0);
			_parameterID.OriginalValue = _parameterID.CurrentValue;
			_parameterID.Nullable = false;
			_parameterID.IsIdentity = false;

			// The path fields start empty but are non-nullable, so each must be given a value
			// before an insert or update will pass validation.
			_importPath.CurrentValue = Convert.ToString(string.Empty);
			_importPath.OriginalValue = _importPath.CurrentValue;
			_importPath.Nullable = false;
			_importPath.IsIdentity = false;
			_importPath.MaxLength = 255;

			_exportPath.CurrentValue = Convert.ToString(string.Empty);
			_exportPath.OriginalValue = _exportPath.CurrentValue;
			_exportPath.Nullable = false;
			_exportPath.IsIdentity = false;
			_exportPath.MaxLength = 255;

			_archivePath.CurrentValue = Convert.ToString(string.Empty);
			_archivePath.OriginalValue = _archivePath.CurrentValue;
			_archivePath.Nullable = false;
			_archivePath.IsIdentity = false;
			_archivePath.MaxLength = 255;

			_logPath.CurrentValue = Convert.ToString(string.Empty);
			_logPath.OriginalValue = _logPath.CurrentValue;
			_logPath.Nullable = false;
			_logPath.IsIdentity = false;
			_logPath.MaxLength = 255;

			_customerAccountNumber.CurrentValue = Convert.ToString(string.Empty);
			_customerAccountNumber.OriginalValue = _customerAccountNumber.CurrentValue;
			_customerAccountNumber.Nullable = false;
			_customerAccountNumber.IsIdentity = false;
			// CustomerAccountNumber is required and limited to 8 characters, so it must be between
			// 1 and 8 characters long once spaces are ignored for the empty test.
			_customerAccountNumber.MaxLength = 8;

			_tillDifferenceNominal.CurrentValue = Convert.ToString(string.Empty);
			_tillDifferenceNominal.OriginalValue = _tillDifferenceNominal.CurrentValue;
			// Nullable text fields may stay empty; only their length limit still applies.
			_tillDifferenceNominal.Nullable = true;
			_tillDifferenceNominal.IsIdentity = false;
			_tillDifferenceNominal.MaxLength = 8;

			_narrativePrefix.CurrentValue = Convert.ToString(string.Empty);
			_narrativePrefix.OriginalValue = _narrativePrefix.CurrentValue;
			_narrativePrefix.Nullable = true;
			_narrativePrefix.IsIdentity = false;
			// NarrativePrefix allows up to 20 characters and may be left empty.
			_narrativePrefix.MaxLength = 20;

			_splitCashLodgement.CurrentValue = Convert.ToBoolean(false);
			_splitCashLodgement.OriginalValue = _splitCashLodgement.CurrentValue;
			_splitCashLodgement.Nullable = false;
			_splitCashLodgement.IsIdentity = false;

			_cashIntegrationCode.CurrentValue = Convert.ToString(string.Empty);
			_cashIntegrationCode.OriginalValue = _cashIntegrationCode.CurrentValue;
			_cashIntegrationCode.Nullable = true;
			_cashIntegrationCode.IsIdentity = false;
			_cashIntegrationCode.MaxLength = 10;

			_cashIntegrationCurrency.CurrentValue = Convert.ToString(string.Empty);
			_cashIntegrationCurrency.OriginalValue = _cashIntegrationCurrency.CurrentValue;
			_cashIntegrationCurrency.Nullable = true;
			_cashIntegrationCurrency.IsIdentity = false;
			_cashIntegrationCurrency.MaxLength = 3;

			_mcDVPNEnabled.CurrentValue = Convert.ToBoolean(false);
			_mcDVPNEnabled.OriginalValue = _mcDVPNEnabled.CurrentValue;
			_mcDVPNEnabled.Nullable = false;
			_mcDVPNEnabled.IsIdentity = false;

			_mcDVPNUseDiscovery.CurrentValue = Convert.ToBoolean(false);
			_mcDVPNUseDiscovery.OriginalValue = _mcDVPNUseDiscovery.CurrentValue;
			_mcDVPNUseDiscovery.Nullable = false;
			_mcDVPNUseDiscovery.IsIdentity = false;

			_mcDVPNIPAddress.CurrentValue = Convert.ToString(string.Empty);
			_mcDVPNIPAddress.OriginalValue = _mcDVPNIPAddress.CurrentValue;
			_mcDVPNIPAddress.Nullable = true;
			_mcDVPNIPAddress.IsIdentity = false;
			// The four McDVPN text fields share a 60-character limit and are all nullable.
			_mcDVPNIPAddress.MaxLength = 60;

			_mcDVPNUserDomain.CurrentValue = Convert.ToString(string.Empty);
			_mcDVPNUserDomain.OriginalValue = _mcDVPNUserDomain.CurrentValue;
			_mcDVPNUserDomain.Nullable = true;
			_mcDVPNUserDomain.IsIdentity = false;
			_mcDVPNUserDomain.MaxLength = 60;

			_mcDVPNUserName.CurrentValue = Convert.ToString(string.Empty);
			_mcDVPNUserName.OriginalValue = _mcDVPNUserName.CurrentValue;
			_mcDVPNUserName.Nullable = true;
			_mcDVPNUserName.IsIdentity = false;
			_mcDVPNUserName.MaxLength = 60;

			_mcDVPNUserPassword.CurrentValue = Convert.ToString(string.Empty);
			_mcDVPNUserPassword.OriginalValue = _mcDVPNUserPassword.CurrentValue;
			_mcDVPNUserPassword.Nullable = true;
			_mcDVPNUserPassword.IsIdentity = false;
			_mcDVPNUserPassword.MaxLength = 60;

			_loginName.CurrentValue = Convert.ToString(string.Empty);
			_loginName.OriginalValue = _loginName.CurrentValue;
			_loginName.Nullable = false;
			_loginName.IsIdentity = false;
			// LoginName is required and limited to 30 characters.
			_loginName.MaxLength = 30;

			// This timestamp is taken once when the object is built; it does not change on later
			// saves unless RecordTimeStamp is set.
			_recordTimeStamp.CurrentValue = Convert.ToDateTime(DateTime.Now);
			_recordTimeStamp.OriginalValue = _recordTimeStamp.CurrentValue;
			_recordTimeStamp.Nullable = false;
			_recordTimeStamp.IsIdentity = false;

			// This value is the same one that ValidateField treats as unset for dates, but
			// StartDate is nullable so the check is skipped.
			_startDate.CurrentValue = Convert.ToDateTime(Obtaza.CodeBase.MyDateTime.MinValue);
			_startDate.OriginalValue = _startDate.CurrentValue;
			_startDate.Nullable = true;
			_startDate.IsIdentity = false;
		}

		private void InitInsertCommand(OleDbCommand cmd) {
			string sbField = "INSERT INTO RCParameter (ImportPath,ExportPath,ArchivePath,LogPath,CustomerAccountNumber,TillDifferenceNominal,NarrativePrefix,SplitCashLodgement,CashIntegrationCode,CashIntegrationCurrency,McDVPNEnabled,McDVPNUseDiscovery,McDVPNIPAddress,McDVPNUserDomain,McDVPNUserName,McDVPNUserPassword,LoginName,RecordTimeStamp,StartDate) Values (";
			  // The first placeholder has no comma and each later one adds ",?", so the values
			  // list grows from "(?" to "(?,?" and ends with 19 marks. The OleDb provider binds
			  // "?" marks by position, not by name, so each Add call must follow the column order
			  // written above.
			  sbField = string.Format ("{0}?", sbField);
			  AddStringParameter (cmd, FIELD_IMPORTPATH, _importPath.CurrentValue);
			  sbField = string.Format ("{0},?", sbField);
			  AddStringParameter (cmd, FIELD_EXPORTPATH, _exportPath.CurrentValue);
			  sbField = string.Format ("{0},?", sbField);
			  AddStringParameter (cmd, FIELD_ARCHIVEPATH, _archivePath.CurrentValue);
			  sbField = string.Format ("{0},?", sbField);
			  AddStringParameter (cmd, FIELD_LOGPATH, _logPath.CurrentValue);
			  sbField = string.Format ("{0},?", sbField);
			  AddStringParameter (cmd, FIELD_CUSTOMERACCOUNTNUMBER, _customerAccountNumber.CurrentValue);
			  sbField = string.Format ("{0},?", sbField);
			  AddStringParameter (cmd, FIELD_TILLDIFFERENCENOMINAL, _tillDifferenceNominal.CurrentValue);
			  sbField = string.Format ("{0},?", sbField);
			  AddStringParameter (cmd, FIELD_NARRATIVEPREFIX, _narrativePrefix.CurrentValue);
			  sbField = string.Format ("{0},?", sbField);
			  // Boolean columns are bound as OleDbType.Boolean through AddBooleanParameter; every
			  // text column goes through AddStringParameter.
			  AddBooleanParameter (cmd, FIELD_SPLITCASHLODGEMENT, _splitCashLodgement.CurrentValue);
			  sbField = string.Format ("{0},?", sbField);
			  AddStringParameter (cmd, FIELD_CASHINTEGRATIONCODE, _cashIntegrationCode.CurrentValue);
			  sbField = string.Format ("{0},?", sbField);
			  AddStringParameter (cmd, FIELD_CASHINTEGRATIONCURRENCY, _cashIntegrationCurrency.CurrentValue);
			  sbField = string.Format ("{0},?", sbField);
			  AddBooleanParameter (cmd, FIELD_MCDVPNENABLED, _mcDVPNEnabled.CurrentValue);
			  sbField = string.Format ("{0},?", sbField);
			  AddBooleanParameter (cmd, FIELD_MCDVPNUSEDISCOVERY, _mcDVPNUseDiscovery.CurrentValue);
			  sbField = string.Format ("{0},?", sbField);
			  AddStringParameter (cmd, FIELD_MCDVPNIPADDRESS, _mcDVPNIPAddress.CurrentValue);
			  sbField = string.Format ("{0},?", sbField);
			  AddStringParameter (cmd, FIELD_MCDVPNUSERDOMAIN, _mcDVPNUserDomain.CurrentValue);
			  sbField = string.Format ("{0},?", sbField);
			  AddStringParameter (cmd, FIELD_MCDVPNUSERNAME, _mcDVPNUserName.CurrentValue);
			  sbField = string.Format ("{0},?", sbField);
			  AddStringParameter (cmd, FIELD_MCDVPNUSERPASSWORD, _mcDVPNUserPassword.CurrentValue);
			  sbField = string.Format ("{0},?", sbField);
			  AddStringParameter (cmd, FIELD_LOGINNAME, _loginName.CurrentValue);
			  sbField = string.Format ("{0},?", sbField);
			  AddDateParameter (cmd, FIELD_RECORDTIMESTAMP, _recordTimeStamp.CurrentValue);
			  sbField = string.Format ("{0},?", sbField);
			  AddDateParameter (cmd, FIELD_STARTDATE, _startDate.CurrentValue);
			 // Closing the values list finishes the statement; reordering either the column list
			 // or these calls would put values into the wrong columns.
			 sbField += ")";
			cmd.CommandText = sbField;
		}

		/// <summary>
		/// Builds an UPDATE that rewrites every column, whether or not its field changed, with
		/// placeholders filled in the same positional order as the SET list.
		/// </summary>
		private void InitUpdateCommand(OleDbCommand cmd) {
			string sbField = "UPDATE RCParameter";
			   sbField = string.Format ("{0} Set ImportPath=?",sbField);
			   AddStringParameter (cmd, FIELD_IMPORTPATH, _importPath.CurrentValue);
			   sbField = string.Format ("{0}, ExportPath=?",sbField);
			   AddStringParameter (cmd, FIELD_EXPORTPATH, _exportPath.CurrentValue);
			   sbField = string.Format ("{0}, ArchivePath=?",sbField);
			   AddStringParameter (cmd, FIELD_ARCHIVEPATH, _archivePath.CurrentValue);
			   sbField = string.Format ("{0}, LogPath=?",sbField);
			   AddStringParameter (cmd, FIELD_LOGPATH, _logPath.CurrentValue);
			   sbField = string.Format ("{0}, CustomerAccountNumber=?",sbField);
			   AddStringParameter (cmd, FIELD_CUSTOMERACCOUNTNUMBER, _customerAccountNumber.CurrentValue);
			   sbField = string.Format ("{0}, TillDifferenceNominal=?",sbField);
			   AddStringParameter (cmd, FIELD_TILLDIFFERENCENOMINAL, _tillDifferenceNominal.CurrentValue);
			   sbField = string.Format ("{0}, NarrativePrefix=?",sbField);
			   AddStringParameter (cmd, FIELD_NARRATIVEPREFIX, _narrativePrefix.CurrentValue);
			   sbField = string.Format ("{0}, SplitCashLodgement=?",sbField);
			   AddBooleanParameter (cmd, FIELD_SPLITCASHLODGEMENT, _splitCashLodgement.CurrentValue);
			   sbField = string.Format ("{0}, CashIntegrationCode=?",sbField);
			   AddStringParameter (cmd, FIELD_CASHINTEGRATIONCODE, _cashIntegrationCode.CurrentValue);
			   sbField = string.Format ("{0}, CashIntegrationCurrency=?",sbField);
			   AddStringParameter (cmd, FIELD_CASHINTEGRATIONCURRENCY, _cashIntegrationCurrency.CurrentValue);
			   sbField = string.Format ("{0}, McDVPNEnabled=?",sbField);
			   AddBooleanParameter (cmd, FIELD_MCDVPNENABLED, _mcDVPNEnabled.CurrentValue);
			   sbField = string.Format ("{0}, McDVPNUseDiscovery=?",sbField);
			   AddBooleanParameter (cmd, FIELD_MCDVPNUSEDISCOVERY, _mcDVPNUseDiscovery.CurrentValue);
			   sbField = string.Format ("{0}, McDVPNIPAddress=?",sbField);
			   AddStringParameter (cmd, FIELD_MCDVPNIPADDRESS, _mcDVPNIPAddress.CurrentValue);
			   sbField = string.Format ("{0}, McDVPNUserDomain=?",sbField);
			   AddStringParameter (cmd, FIELD_MCDVPNUSERDOMAIN, _mcDVPNUserDomain.CurrentValue);
			   sbField = string.Format ("{0}, McDVPNUserName=?",sbField);
			   AddStringParameter (cmd, FIELD_MCDVPNUSERNAME, _mcDVPNUserName.CurrentValue);
			   sbField = string.Format ("{0}, McDVPNUserPassword=?",sbField);
			   AddStringParameter (cmd, FIELD_MCDVPNUSERPASSWORD, _mcDVPNUserPassword.CurrentValue);
			   sbField = string.Format ("{0}, LoginName=?",sbField);
			   AddStringParameter (cmd, FIELD_LOGINNAME, _loginName.CurrentValue);
			   sbField = string.Format ("{0}, RecordTimeStamp=?",sbField);
			   AddDateParameter (cmd, FIELD_RECORDTIMESTAMP, _recordTimeStamp.CurrentValue);
			   sbField = string.Format ("{0}, StartDate=?",sbField);
			   AddDateParameter (cmd, FIELD_STARTDATE, _startDate.CurrentValue);
			 // The key parameter is added last because its "?" is the last one in the text. Adding
			 // it earlier would shift every value by one column.
			 sbField = string.Format ("{0} where ParameterID=?",sbField);
			 AddIntegerParameter (cmd, FIELD_PARAMETERID, _parameterID.CurrentValue);
			cmd.CommandText = sbField;
		}

		/// <summary>
		/// Deletes by key only; format gives "Delete from [RCParameter] where ParameterID=?" with
		/// the bracketed table name.
		/// </summary>
		private void InitDeleteCommand(OleDbCommand cmd) {
			string sb = "Delete from {0} where {1}=?";
			   sb = string.Format (sb, TABLE_NAME, FIELD_PARAMETERID);
			   // The current ParameterID is bound as the single placeholder, so a new object still
			   // holding its default of 0 targets key 0.
			   AddIntegerParameter (cmd, FIELD_PARAMETERID, _parameterID.CurrentValue);
			cmd.CommandText = sb;
		}

		#region Additional Helper Functions
		/// <summary>
		/// A null value is sent as an empty string, and any other object goes through ToString. The
		/// "@" name is only a label, since binding is positional.
		/// </summary>
		private void AddStringParameter(OleDbCommand cmd, string name, object value) {
			cmd.Parameters.Add("@" + name, OleDbType.VarWChar).Value = value == null ? string.Empty : value.ToString();
		}

		/// <summary>
		/// The value is converted with Convert.ToBoolean, which returns false for null.
		/// </summary>
		private void AddBooleanParameter(OleDbCommand cmd, string name, object value) {
			cmd.Parameters.Add("@" + name, OleDbType.Boolean).Value = Convert.ToBoolean(value);
		}

		/// <summary>
		/// The value is converted with Convert.ToDateTime, which returns DateTime.MinValue for null
		/// and parses a string.
		/// </summary>
		private void AddDateParameter(OleDbCommand cmd, string name, object date) {
			cmd.Parameters.Add("@" + name, OleDbType.Date).Value = Convert.ToDateTime(date);
		}

		/// <summary>
		/// The value is converted with Convert.ToInt32, which also parses the string key stored
		/// after an insert.
		/// </summary>
		private void AddIntegerParameter(OleDbCommand cmd, string name, object value) {
			cmd.Parameters.Add("@" + name, OleDbType.Integer).Value = Convert.ToInt32(value);
		}

		#endregion
	} // End of Class
} // End of Namespace
