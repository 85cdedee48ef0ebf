/*
 * Maps one row of the NLBudgetInfo table to an object that loads, tracks, validates and writes
 * itself over OleDb. The constructor registers twenty DataField objects in the shared _fields
 * collection and then gives them defaults and validation rules. Populate fills them from a reader
 * and marks the row Unchanged, while the property setters report edits through DataStateChanged.
 * Update reads _dataRowState to choose an INSERT, UPDATE or DELETE, runs it on the base class's
 * active connection and transaction, and resets the state to Unchanged. ValidateField checks every
 * registered field against its Nullable and MaxLength settings before an insert or an update.
 */
using System;
using System.Data;
using System.Data.OleDb;
using System.Collections.Generic;
using Obtaza.CodeBase;
using Obtaza.Data.Core;

namespace Obtaza.PrideLia.COVelmeria.PersistentObjects {
  /// <summary>
  /// Each column is held in a DataField that keeps a current value and an original value, and each
  /// public property converts the stored object to its CLR type on every read.
  /// </summary>
  public class PersistentNLBudgetInfo : OleDbBaseDataObject {
    #region Constants
    #region Table Name
    /// <summary>
    /// The brackets make this usable directly in SQL; InitDeleteCommand puts it into its DELETE
    /// text, while the INSERT and UPDATE texts name the table without brackets.
    /// </summary>
    public const string TABLE_NAME = "[NLBudgetInfo]";
    #endregion
    #region Field Name
    /// <summary>
    /// These names must match the reader's column names exactly, because Populate looks columns up
    /// by these strings.
    /// </summary>
    public const string FIELD_BUDGETINFOID = "BudgetInfoID";
    public const string FIELD_BUDGETTYPEID = "BudgetTypeID";
    public const string FIELD_NOMINALCODE = "NominalCode";
    public const string FIELD_NOMINALCODENAME = "NominalCodeName";
    public const string FIELD_DEPARTMENT = "Department";
    public const string FIELD_DEPARTMENTNAME = "DepartmentName";
    public const string FIELD_PERIOD = "Period";
    public const string FIELD_YEAR = "Year";
    public const string FIELD_YEARPERIOD = "YearPeriod";
    public const string FIELD_BALANCE = "Balance";
    public const string FIELD_CURRENTACTUAL = "CurrentActual";
    public const string FIELD_CURRENTBUDGET = "CurrentBudget";
    public const string FIELD_PREVIOUSACTUAL = "PreviousActual";
    public const string FIELD_PREVIOUSBUDGET = "PreviousBudget";
    public const string FIELD_TRANNUMBER = "TranNumber";
    public const string FIELD_TRANDATE = "TranDate";
    public const string FIELD_TRANTYPE = "TranType";
    public const string FIELD_TRANREFERENCE = "TranReference";
    public const string FIELD_SYNCDATE = "SyncDate";
    public const string FIELD_SYNCBY = "SyncBy";
    #endregion
    #endregion // Constants
    #region Fields
    /// <summary>
    /// The only field built with true as its third argument; it is the key that UPDATE and DELETE
    /// match on, and INSERT leaves it out.
    /// </summary>
    protected DataField _budgetInfoID = new DataField(FIELD_BUDGETINFOID, typeof(int), true);
    protected DataField _budgetTypeID = new DataField(FIELD_BUDGETTYPEID, typeof(int), false);
    protected DataField _nominalCode = new DataField(FIELD_NOMINALCODE, typeof(int), false);
    protected DataField _nominalCodeName = new DataField(FIELD_NOMINALCODENAME, typeof(string), false);
    protected DataField _department = new DataField(FIELD_DEPARTMENT, typeof(string), false);
    protected DataField _departmentName = new DataField(FIELD_DEPARTMENTNAME, typeof(string), false);
    protected DataField _period = new DataField(FIELD_PERIOD, typeof(int), false);
    protected DataField _year = new DataField(FIELD_YEAR, typeof(int), false);
    protected DataField _yearPeriod = new DataField(FIELD_YEARPERIOD, typeof(int), false);
    /// <summary>
    /// The decimal fields start as Convert.ToDecimal(null), which is 0, so a new object reads 0 for
    /// every amount.
    /// </summary>
    protected DataField _balance = new DataField(FIELD_BALANCE, typeof(decimal), false);
    protected DataField _currentActual = new DataField(FIELD_CURRENTACTUAL, typeof(decimal), false);
    protected DataField _currentBudget = new DataField(FIELD_CURRENTBUDGET, typeof(decimal), false);
    protected DataField _previousActual = new DataField(FIELD_PREVIOUSACTUAL, typeof(decimal), false);
    protected DataField _previousBudget = new DataField(FIELD_PREVIOUSBUDGET, typeof(decimal), false);
    protected DataField _tranNumber = new DataField(FIELD_TRANNUMBER, typeof(int), false);
    /// <summary>
    /// Date fields start at MyDateTime.MinValue, and ValidateField treats that value as "not set"
    /// for the non-nullable SyncDate.
    /// </summary>
    protected DataField _tranDate = new DataField(FIELD_TRANDATE, typeof(DateTime), false);
    protected DataField _tranType = new DataField(FIELD_TRANTYPE, typeof(string), false);
    protected DataField _tranReference = new DataField(FIELD_TRANREFERENCE, typeof(string), false);
    protected DataField _syncDate = new DataField(FIELD_SYNCDATE, typeof(DateTime), false);
    protected DataField _syncBy = new DataField(FIELD_SYNCBY, typeof(string), false);
    #endregion // Fields
    #region Constructors
    /// <summary>
    /// Registration has to come before SetDefaults so that the fields SetDefaults configures are
    /// already in _fields when ValidateField iterates over it.
    /// </summary>
    public PersistentNLBudgetInfo() {
      InitializeDataFieldCollection();
      SetDefaults();
    }
    #endregion // Constructors
    #region Properties
    /// <summary>
    /// Every setter below follows one pattern: it compares the converted current value with the new
    /// value, reports a change only when they differ, and then stores the value and sets IsDirty.
    /// </summary>
    public int BudgetInfoID {
      get { return Convert.ToInt32(_budgetInfoID.CurrentValue); }
      set {
        // Assigning the same value again skips DataStateChanged, so assigning unchanged data does
        // not by itself mark the row Modified.
        if (Convert.ToInt32(_budgetInfoID.CurrentValue) != value)
          DataStateChanged(DataRowState.Modified, FIELD_BUDGETINFOID);
        _budgetInfoID.CurrentValue = Convert.ToInt32(value);
        // IsDirty is set even when the value did not change, so it records that an assignment
        // happened, not that the data differs.
        _budgetInfoID.IsDirty = true;
      }
    }
    public int BudgetTypeID {
      get { return Convert.ToInt32(_budgetTypeID.CurrentValue); }
      set {
        if (Convert.ToInt32(_budgetTypeID.CurrentValue) != value)
          DataStateChanged(DataRowState.Modified, FIELD_BUDGETTYPEID);
        _budgetTypeID.CurrentValue = Convert.ToInt32(value);
        _budgetTypeID.IsDirty = true;
      }
    }
    public int NominalCode {
      get { return Convert.ToInt32(_nominalCode.CurrentValue); }
      set {
        if (Convert.ToInt32(_nominalCode.CurrentValue) != value)
          DataStateChanged(DataRowState.Modified, FIELD_NOMINALCODE);
        _nominalCode.CurrentValue = Convert.ToInt32(value);
        _nominalCode.IsDirty = true;
      }
    }
    public string NominalCodeName {
      get { return Convert.ToString(_nominalCodeName.CurrentValue); }
      set {
        // The string comparison is ordinal and case-sensitive, so "abc" replacing "ABC" counts as
        // a change.
        if (Convert.ToString(_nominalCodeName.CurrentValue) != value)
          DataStateChanged(DataRowState.Modified, FIELD_NOMINALCODENAME);
        _nominalCodeName.CurrentValue = Convert.ToString(value);
        _nominalCodeName.IsDirty = true;
      }
    }
    public string Department {
      get { return Convert.ToString(_department.CurrentValue); }
      set {
        if (Convert.ToString(_department.CurrentValue) != value)
          DataStateChanged(DataRowState.Modified, FIELD_DEPARTMENT);
        _department.CurrentValue = Convert.ToString(value);
        _department.IsDirty = true;
      }
    }
    public string DepartmentName {
      get { return Convert.ToString(_departmentName.CurrentValue); }
      set {
        if (Convert.ToString(_departmentName.CurrentValue) != value)
          DataStateChanged(DataRowState.Modified, FIELD_DEPARTMENTNAME);
        _departmentName.CurrentValue = Convert.ToString(value);
        _departmentName.IsDirty = true;
      }
    }
    public int Period {
      get { return Convert.ToInt32(_period.CurrentValue); }
      set {
        if (Convert.ToInt32(_period.CurrentValue) != value)
          DataStateChanged(DataRowState.Modified, FIELD_PERIOD);
        _period.CurrentValue = Convert.ToInt32(value);
        _period.IsDirty = true;
      }
    }
    public int Year {
      get { return Convert.ToInt32(_year.CurrentValue); }
      set {
        if (Convert.ToInt32(_year.CurrentValue) != value)
          DataStateChanged(DataRowState.Modified, FIELD_YEAR);
        _year.CurrentValue = Convert.ToInt32(value);
        _year.IsDirty = true;
      }
    }
    public int YearPeriod {
      get { return Convert.ToInt32(_yearPeriod.CurrentValue); }
      set {
        if (Convert.ToInt32(_yearPeriod.CurrentValue) != value)
          DataStateChanged(DataRowState.Modified, FIELD_YEARPERIOD);
        _yearPeriod.CurrentValue = Convert.ToInt32(value);
        _yearPeriod.IsDirty = true;
      }
    }
    /// <summary>
    /// Decimal comparison is by value, so assigning 1.50m over a stored 1.5m is not treated as a
    /// change.
    /// </summary>
    public decimal Balance {
      get { return Convert.ToDecimal(_balance.CurrentValue); }
      set {
        if (Convert.ToDecimal(_balance.CurrentValue) != value)
          DataStateChanged(DataRowState.Modified, FIELD_BALANCE);
        _balance.CurrentValue = Convert.ToDecimal(value);
        _balance.IsDirty = true;
      }
    }
    public decimal CurrentActual {
      get { return Convert.ToDecimal(_currentActual.CurrentValue); }
      set {
        if (Convert.ToDecimal(_currentActual.CurrentValue) != value)
          DataStateChanged(DataRowState.Modified, FIELD_CURRENTACTUAL);
        _currentActual.CurrentValue = Convert.ToDecimal(value);
        _currentActual.IsDirty = true;
      }
    }
    public decimal CurrentBudget {
      get { return Convert.ToDecimal(_currentBudget.CurrentValue); }
      set {
        if (Convert.ToDecimal(_currentBudget.CurrentValue) != value)
          DataStateChanged(DataRowState.Modified, FIELD_CURRENTBUDGET);
        _currentBudget.CurrentValue = Convert.ToDecimal(value);
        _currentBudget.IsDirty = true;
      }
    }
    public decimal PreviousActual {
      get { return Convert.ToDecimal(_previousActual.CurrentValue); }
      set {
        if (Convert.ToDecimal(_previousActual.CurrentValue) != value)
          DataStateChanged(DataRowState.Modified, FIELD_PREVIOUSACTUAL);
        _previousActual.CurrentValue = Convert.ToDecimal(value);
        _previousActual.IsDirty = true;
      }
    }
    public decimal PreviousBudget {
      get { return Convert.ToDecimal(_previousBudget.CurrentValue); }
      set {
        if (Convert.ToDecimal(_previousBudget.CurrentValue) != value)
          DataStateChanged(DataRowState.Modified, FIELD_PREVIOUSBUDGET);
        _previousBudget.CurrentValue = Convert.ToDecimal(value);
        _previousBudget.IsDirty = true;
      }
    }
    public int TranNumber {
      get { return Convert.ToInt32(_tranNumber.CurrentValue); }
      set {
        if (Convert.ToInt32(_tranNumber.CurrentValue) != value)
          DataStateChanged(DataRowState.Modified, FIELD_TRANNUMBER);
        _tranNumber.CurrentValue = Convert.ToInt32(value);
        _tranNumber.IsDirty = true;
      }
    }
    /// <summary>
    /// DateTime equality compares ticks only, so the same time with a different Kind is not treated
    /// as a change.
    /// </summary>
    public DateTime TranDate {
      get { return Convert.ToDateTime(_tranDate.CurrentValue); }
      set {
        if (Convert.ToDateTime(_tranDate.CurrentValue) != value)
          DataStateChanged(DataRowState.Modified, FIELD_TRANDATE);
        _tranDate.CurrentValue = Convert.ToDateTime(value);
        _tranDate.IsDirty = true;
      }
    }
    public string TranType {
      get { return Convert.ToString(_tranType.CurrentValue); }
      set {
        if (Convert.ToString(_tranType.CurrentValue) != value)
          DataStateChanged(DataRowState.Modified, FIELD_TRANTYPE);
        _tranType.CurrentValue = Convert.ToString(value);
        _tranType.IsDirty = true;
      }
    }
    public string TranReference {
      get { return Convert.ToString(_tranReference.CurrentValue); }
      set {
        if (Convert.ToString(_tranReference.CurrentValue) != value)
          DataStateChanged(DataRowState.Modified, FIELD_TRANREFERENCE);
        _tranReference.CurrentValue = Convert.ToString(value);
        _tranReference.IsDirty = true;
      }
    }
    public DateTime SyncDate {
      get { return Convert.ToDateTime(_syncDate.CurrentValue); }
      set {
        if (Convert.ToDateTime(_syncDate.CurrentValue) != value)
          DataStateChanged(DataRowState.Modified, FIELD_SYNCDATE);
        _syncDate.CurrentValue = Convert.ToDateTime(value);
        _syncDate.IsDirty = true;
      }
    }
    public string SyncBy {
      get { return Convert.ToString(_syncBy.CurrentValue); }
      set {
        if (Convert.ToString(_syncBy.CurrentValue) != value)
          DataStateChanged(DataRowState.Modified, FIELD_SYNCBY);
        _syncBy.CurrentValue = Convert.ToString(value);
        _syncBy.IsDirty = true;
      }
    }
    #endregion // Properties
    #region Methods
    /// <summary>
    /// Only non-null columns are copied. A DBNull column leaves the field at whatever it held
    /// before, which is the SetDefaults value on a fresh object, for example 0 for Balance or an
    /// empty string for Department.
    /// </summary>
    protected override void Populate(OleDbDataReader reader) {
      if (reader[FIELD_BUDGETINFOID] != DBNull.Value) {
        _budgetInfoID.CurrentValue = reader[FIELD_BUDGETINFOID];
        // Setting OriginalValue equal to CurrentValue makes the loaded row the baseline for later
        // comparisons. The raw reader object is stored, and the typed property getters convert it
        // on each read.
        _budgetInfoID.OriginalValue = reader[FIELD_BUDGETINFOID];
      }
      if (reader[FIELD_BUDGETTYPEID] != DBNull.Value) {
        _budgetTypeID.CurrentValue = reader[FIELD_BUDGETTYPEID];
        _budgetTypeID.OriginalValue = reader[FIELD_BUDGETTYPEID];
      }
      if (reader[FIELD_NOMINALCODE] != DBNull.Value) {
        _nominalCode.CurrentValue = reader[FIELD_NOMINALCODE];
        _nominalCode.OriginalValue = reader[FIELD_NOMINALCODE];
      }
      if (reader[FIELD_NOMINALCODENAME] != DBNull.Value) {
        _nominalCodeName.CurrentValue = reader[FIELD_NOMINALCODENAME];
        _nominalCodeName.OriginalValue = reader[FIELD_NOMINALCODENAME];
      }
      if (reader[FIELD_DEPARTMENT] != DBNull.Value) {
        _department.CurrentValue = reader[FIELD_DEPARTMENT];
        _department.OriginalValue = reader[FIELD_DEPARTMENT];
      }
      if (reader[FIELD_DEPARTMENTNAME] != DBNull.Value) {
        _departmentName.CurrentValue = reader[FIELD_DEPARTMENTNAME];
        _departmentName.OriginalValue = reader[FIELD_DEPARTMENTNAME];
      }
      if (reader[FIELD_PERIOD] != DBNull.Value) {
        _period.CurrentValue = reader[FIELD_PERIOD];
        _period.OriginalValue = reader[FIELD_PERIOD];
      }
      if (reader[FIELD_YEAR] != DBNull.Value) {
        _year.CurrentValue = reader[FIELD_YEAR];
        _year.OriginalValue = reader[FIELD_YEAR];
      }
      if (reader[FIELD_YEARPERIOD] != DBNull.Value) {
        _yearPeriod.CurrentValue = reader[FIELD_YEARPERIOD];
        _yearPeriod.OriginalValue = reader[FIELD_YEARPERIOD];
      }
      if (reader[FIELD_BALANCE] != DBNull.Value) {
        _balance.CurrentValue = reader[FIELD_BALANCE];
        _balance.OriginalValue = reader[FIELD_BALANCE];
      }
      if (reader[FIELD_CURRENTACTUAL] != DBNull.Value) {
        _currentActual.CurrentValue = reader[FIELD_CURRENTACTUAL];
        _currentActual.OriginalValue = reader[FIELD_CURRENTACTUAL];
      }
      if (reader[FIELD_CURRENTBUDGET] != DBNull.Value) {
        _currentBudget.CurrentValue = reader[FIELD_CURRENTBUDGET];
        _currentBudget.OriginalValue = reader[FIELD_CURRENTBUDGET];
      }
      if (reader[FIELD_PREVIOUSACTUAL] != DBNull.Value) {
        _previousActual.CurrentValue = reader[FIELD_PREVIOUSACTUAL];
        _previousActual.OriginalValue = reader[FIELD_PREVIOUSACTUAL];
      }
      if (reader[FIELD_PREVIOUSBUDGET] != DBNull.Value) {
        _previousBudget.CurrentValue = reader[FIELD_PREVIOUSBUDGET];
        _previousBudget.OriginalValue = reader[FIELD_PREVIOUSBUDGET];
      }
      if (reader[FIELD_TRANNUMBER] != DBNull.Value) {
        _tranNumber.CurrentValue = reader[FIELD_TRANNUMBER];
        _tranNumber.OriginalValue = reader[FIELD_TRANNUMBER];
      }
      if (reader[FIELD_TRANDATE] != DBNull.Value) {
        _tranDate.CurrentValue = reader[FIELD_TRANDATE];
        _tranDate.OriginalValue = reader[FIELD_TRANDATE];
      }
      if (reader[FIELD_TRANTYPE] != DBNull.Value) {
        _tranType.CurrentValue = reader[FIELD_TRANTYPE];
        _tranType.OriginalValue = reader[FIELD_TRANTYPE];
      }
      if (reader[FIELD_TRANREFERENCE] != DBNull.Value) {
        _tranReference.CurrentValue = reader[FIELD_TRANREFERENCE];
        _tranReference.OriginalValue = reader[FIELD_TRANREFERENCE];
      }
      if (reader[FIELD_SYNCDATE] != DBNull.Value) {
        _syncDate.CurrentValue = reader[FIELD_SYNCDATE];
        _syncDate.OriginalValue = reader[FIELD_SYNCDATE];
      }
      if (reader[FIELD_SYNCBY] != DBNull.Value) {
        _syncBy.CurrentValue = reader[FIELD_SYNCBY];
        _syncBy.OriginalValue = reader[FIELD_SYNCBY];
      }
      // The assignments above bypass the property setters, so loading never reports a change, and
      // the row state is set to Unchanged directly.
      _dataRowState = DataRowState.Unchanged;
    }
    /// <summary>
    /// Persists the pending change in a single command. If ValidateField throws, nothing is
    /// executed and _dataRowState keeps its value, so Update can be called again once the data has
    /// been corrected.
    /// </summary>
    public override void Update() {
      // A loaded or already saved row has nothing to write, so no command is built.
      if (_dataRowState == DataRowState.Unchanged)
        return;
      using (OleDbCommand cmd = new OleDbCommand()) {
        // The command uses the connection and the transaction held by _serverConnection, so the
        // write commits or rolls back together with whatever that transaction covers.
        cmd.Connection = (OleDbConnection)_serverConnection.ActiveConnection;
        cmd.CommandType = CommandType.Text;
        cmd.Transaction = (OleDbTransaction)_serverConnection.ActiveTransaction;
        // Inserts and updates are validated first, so no SQL runs for data that breaks the field
        // rules.
        if (_dataRowState == DataRowState.Added) {
          ValidateField();
          InitInsertCommand(cmd);
        }
        else if (_dataRowState == DataRowState.Modified) {
          ValidateField();
          InitUpdateCommand(cmd);
        }
        else if (_dataRowState == DataRowState.Deleted) {
          // A delete only needs the key, so it is not validated; a row whose other fields are
          // invalid can still be deleted.
          InitDeleteCommand(cmd);
        }
        // All three Init methods add their parameters in the same order as the "?" placeholders,
        // because OleDb binds parameters by position and ignores their names.
        cmd.ExecuteNonQuery();
        // find the new ID.
        if (_dataRowState == DataRowState.Added) {
          // The INSERT parameters must be removed before the command is reused, or they would be
          // sent with the identity query.
          cmd.Parameters.Clear();
          // Reusing the same command keeps the identity query on the same connection and
          // transaction as the insert, which is what lets @@IDENTITY return the value generated by
          // that insert.
          cmd.CommandText = "SELECT @@IDENTITY;";
          // The key is stored as a string; the BudgetInfoID getter turns it back into an int with
          // Convert.ToInt32, so "57" reads as 57.
          _budgetInfoID.CurrentValue = _serverConnection.ExecuteScalarAsString(cmd);
        }
      }
      // After a successful write the object matches the database, so a second Update call returns
      // at once.
      _dataRowState = DataRowState.Unchanged;
    }
    /// <summary>
    /// The single point where fields enter _fields; the order of registration is the order in which
    /// ValidateField checks fields and reports exceptions.
    /// </summary>
    protected virtual void OnAddingDataFieldToCollection(DataField field) {
      _fields.Add(field);
    }
    /// <summary>
    /// All twenty fields are registered, including the key, so ValidateField also checks
    /// BudgetInfoID.
    /// </summary>
    protected void InitializeDataFieldCollection() {
      OnAddingDataFieldToCollection(_budgetInfoID);
      OnAddingDataFieldToCollection(_budgetTypeID);
      OnAddingDataFieldToCollection(_nominalCode);
      OnAddingDataFieldToCollection(_nominalCodeName);
      OnAddingDataFieldToCollection(_department);
      OnAddingDataFieldToCollection(_departmentName);
      OnAddingDataFieldToCollection(_period);
      OnAddingDataFieldToCollection(_year);
      OnAddingDataFieldToCollection(_yearPeriod);
      OnAddingDataFieldToCollection(_balance);
      OnAddingDataFieldToCollection(_currentActual);
      OnAddingDataFieldToCollection(_currentBudget);
      OnAddingDataFieldToCollection(_previousActual);
      OnAddingDataFieldToCollection(_previousBudget);
      OnAddingDataFieldToCollection(_tranNumber);
      OnAddingDataFieldToCollection(_tranDate);
      OnAddingDataFieldToCollection(_tranType);
      OnAddingDataFieldToCollection(_tranReference);
      OnAddingDataFieldToCollection(_syncDate);
      OnAddingDataFieldToCollection(_syncBy);
    }
    #region ValidateField
    /// <summary>
    /// Collects every problem before throwing, so one call reports all invalid fields together
    /// instead of only the first one. Only string and DateTime fields are checked; int and decimal
    /// fields pass whatever their values are.
    /// </summary>
    protected virtual void ValidateField() {
      bool foundInvalid = false;
      List<AvDataException> exs = new List<AvDataException>();
      // A field can add two entries: a non-nullable string of 31 spaces in SyncBy (MaxLength 30)
      // is both blank after Trim and too long.
      foreach (DataField field in _fields) {
        // If not nullable
        if (!field.Nullable) {
          if (field.DataType == typeof(string)) {
            // Trim means text made only of whitespace counts as missing, the same as an empty
            // string.
            if (field.CurrentValue.ToString().Trim() == string.Empty) {
              foundInvalid = true;
              exs.Add(new AvMissingDataException(field));
            }
          }
          else if (field.DataType == typeof(DateTime)) {
            // This cast requires CurrentValue to hold a DateTime. Date values that come from the
            // reader or from the setters satisfy this, and SetDefaults stores MyDateTime.MinValue
            // converted to DateTime.
            if (MyDateTime.IsMinValue((DateTime)field.CurrentValue)) {
              foundInvalid = true;
              exs.Add(new AvInvalidDataException(field));
            }
          }
        }
        // Length Checking
        if (field.DataType == typeof(string) && 
            field.MaxLength != -1 && 
            field.CurrentValue.ToString().Length >field.MaxLength) {
          // MaxLength -1 disables the check. Otherwise length is counted in characters before any
          // Trim, so Department "ABCD" (4 characters, MaxLength 3) fails here.
          foundInvalid = true;
          exs.Add(new AvDataOverflowException(field));
        }
      } // for loop
      // With no problems found, the method returns normally and the caller goes on to build the
      // SQL.
      if (foundInvalid) {
        // The exception names the operation "Update" and the table, and carries the list of field
        // exceptions in registration order.
        AvValidationException ex = new AvValidationException("Update", TABLE_NAME, exs);
        throw ex;
      }
    }
    #endregion // ValidateField
    #region SetDefaults
    /// <summary>
    /// Sets each field's starting value, copies it into OriginalValue, and sets its Nullable,
    /// IsIdentity and, for strings, MaxLength. It writes the DataFields directly, so it never calls
    /// DataStateChanged.
    /// </summary>
    private void SetDefaults() {
      // Setting BudgetInfoID = 0
      _budgetInfoID.CurrentValue = Convert.ToInt32(0);
      _budgetInfoID.OriginalValue = _budgetInfoID.CurrentValue;
      // Nullable false on int and decimal fields has no effect on validation, because
      // ValidateField tests Nullable only for string and DateTime fields.
      _budgetInfoID.Nullable = false;
      _budgetInfoID.IsIdentity = false;

      // Setting BudgetTypeID = 0
      _budgetTypeID.CurrentValue = Convert.ToInt32(0);
      _budgetTypeID.OriginalValue = _budgetTypeID.CurrentValue;
      _budgetTypeID.Nullable = false;
      _budgetTypeID.IsIdentity = false;

      // Setting NominalCode = 0
      _nominalCode.CurrentValue = Convert.ToInt32(0);
      _nominalCode.OriginalValue = _nominalCode.CurrentValue;
      _nominalCode.Nullable = false;
      _nominalCode.IsIdentity = false;

      // Setting NominalCodeName = string.Empty
      _nominalCodeName.CurrentValue = Convert.ToString(string.Empty);
      _nominalCodeName.OriginalValue = _nominalCodeName.CurrentValue;
      // Because the field is nullable, an empty name passes validation, but a name longer than 60
      // characters still fails the length check.
      _nominalCodeName.Nullable = true;
      _nominalCodeName.IsIdentity = false;
      _nominalCodeName.MaxLength = 60;

      // Setting Department = string.Empty
      _department.CurrentValue = Convert.ToString(string.Empty);
      _department.OriginalValue = _department.CurrentValue;
      _department.Nullable = true;
      _department.IsIdentity = false;
      // A value of three characters or fewer is accepted, for example "ABC"; "ABCD" fails.
      _department.MaxLength = 3;

      // Setting DepartmentName = string.Empty
      _departmentName.CurrentValue = Convert.ToString(string.Empty);
      _departmentName.OriginalValue = _departmentName.CurrentValue;
      _departmentName.Nullable = true;
      _departmentName.IsIdentity = false;
      _departmentName.MaxLength = 60;

      // Setting Period = 0
      _period.CurrentValue = Convert.ToInt32(0);
      _period.OriginalValue = _period.CurrentValue;
      _period.Nullable = false;
      _period.IsIdentity = false;

      // Setting Year = 0
      _year.CurrentValue = Convert.ToInt32(0);
      _year.OriginalValue = _year.CurrentValue;
      _year.Nullable = false;
      _year.IsIdentity = false;

      // Setting YearPeriod = 0
      _yearPeriod.CurrentValue = Convert.ToInt32(0);
      _yearPeriod.OriginalValue = _yearPeriod.CurrentValue;
      _yearPeriod.Nullable = false;
      _yearPeriod.IsIdentity = false;

      // Setting Balance = 0
      _balance.CurrentValue = Convert.ToDecimal(null);
      _balance.OriginalValue = _balance.CurrentValue;
      _balance.Nullable = false;
      _balance.IsIdentity = false;

      // Setting CurrentActual = 0
      _currentActual.CurrentValue = Convert.ToDecimal(null);
      _currentActual.OriginalValue = _currentActual.CurrentValue;
      _currentActual.Nullable = false;
      _currentActual.IsIdentity = false;

      // Setting CurrentBudget = 0
      _currentBudget.CurrentValue = Convert.ToDecimal(null);
      _currentBudget.OriginalValue = _currentBudget.CurrentValue;
      _currentBudget.Nullable = false;
      _currentBudget.IsIdentity = false;

      // Setting PreviousActual = 0
      _previousActual.CurrentValue = Convert.ToDecimal(null);
      _previousActual.OriginalValue = _previousActual.CurrentValue;
      _previousActual.Nullable = false;
      _previousActual.IsIdentity = false;

      // Setting PreviousBudget = 0
      _previousBudget.CurrentValue = Convert.ToDecimal(null);
      _previousBudget.OriginalValue = _previousBudget.CurrentValue;
      _previousBudget.Nullable = false;
      _previousBudget.IsIdentity = false;

      // Setting TranNumber = 0
      _tranNumber.CurrentValue = Convert.ToInt32(0);
      _tranNumber.OriginalValue = _tranNumber.CurrentValue;
      _tranNumber.Nullable = true;
      _tranNumber.IsIdentity = false;

      // Setting TranDate = DateTime.MinValue
      _tranDate.CurrentValue = Convert.ToDateTime(MyDateTime.MinValue);
      _tranDate.OriginalValue = _tranDate.CurrentValue;
      // Nullable here means the MinValue default passes validation; it is still sent as a date
      // parameter, not as DBNull.
      _tranDate.Nullable = true;
      _tranDate.IsIdentity = false;

      // Setting TranType = string.Empty
      _tranType.CurrentValue = Convert.ToString(string.Empty);
      _tranType.OriginalValue = _tranType.CurrentValue;
      _tranType.Nullable = true;
      _tranType.IsIdentity = false;
      _tranType.MaxLength = 2;

      // Setting TranReference = string.Empty
      _tranReference.CurrentValue = Convert.ToString(string.Empty);
      _tranReference.OriginalValue = _tranReference.CurrentValue;
      _tranReference.Nullable = true;
      _tranReference.IsIdentity = false;
      _tranReference.MaxLength = 20;

      // Setting SyncDate = DateTime.MinValue
      _syncDate.CurrentValue = Convert.ToDateTime(MyDateTime.MinValue);
      _syncDate.OriginalValue = _syncDate.CurrentValue;
      // Together with the SyncBy rule below, this means a new record saved with its defaults fails
      // validation until both SyncDate and SyncBy are given real values.
      _syncDate.Nullable = false;
      _syncDate.IsIdentity = false;

      // Setting SyncBy = string.Empty
      _syncBy.CurrentValue = Convert.ToString(string.Empty);
      _syncBy.OriginalValue = _syncBy.CurrentValue;
      // Non-nullable and limited to 30 characters, so SyncBy must hold between 1 and 30 characters
      // that are not all whitespace.
      _syncBy.Nullable = false;
      _syncBy.IsIdentity = false;
      _syncBy.MaxLength = 30;

    }
    #endregion
    #region InitInsertCommand & InitUpdateCommand & InitDeleteCommand
    private void InitInsertCommand(OleDbCommand cmd) {
      // BudgetInfoID is left out because the database generates it; Update reads it back
      // afterwards. There are 19 columns and 19 placeholders, and the parameters below follow the
      // column order one to one. Year is bracketed in the SQL text.
      string sqlText = "INSERT INTO NLBudgetInfo (BudgetTypeID,NominalCode,NominalCodeName,Department,DepartmentName,Period,[Year],YearPeriod,Balance,CurrentActual,CurrentBudget,PreviousActual,PreviousBudget,TranNumber,TranDate,TranType,TranReference,SyncDate,SyncBy) Values (?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)";
      AddIntParameter(cmd, _budgetTypeID.CurrentValue);
      AddIntParameter(cmd, _nominalCode.CurrentValue);
      AddStringParameter(cmd, _nominalCodeName.CurrentValue);
      AddStringParameter(cmd, _department.CurrentValue);
      AddStringParameter(cmd, _departmentName.CurrentValue);
      AddIntParameter(cmd, _period.CurrentValue);
      AddIntParameter(cmd, _year.CurrentValue);
      AddIntParameter(cmd, _yearPeriod.CurrentValue);
      AddDecimalParameter(cmd, _balance.CurrentValue);
      AddDecimalParameter(cmd, _currentActual.CurrentValue);
      AddDecimalParameter(cmd, _currentBudget.CurrentValue);
      AddDecimalParameter(cmd, _previousActual.CurrentValue);
      AddDecimalParameter(cmd, _previousBudget.CurrentValue);
      AddIntParameter(cmd, _tranNumber.CurrentValue);
      // Dates go through Convert.ToDateTime, so the MinValue default is sent as an actual date.
      AddDateParameter(cmd, _tranDate.CurrentValue);
      AddStringParameter(cmd, _tranType.CurrentValue);
      AddStringParameter(cmd, _tranReference.CurrentValue);
      AddDateParameter(cmd, _syncDate.CurrentValue);
      AddStringParameter(cmd, _syncBy.CurrentValue);
      cmd.CommandText = sqlText;
    }
    private void InitUpdateCommand(OleDbCommand cmd) {
      // The SET list is built one column at a time, each String.Format appending a clause right
      // after its parameter is added, so text and parameters stay in the same order.
      string sqlText = "UPDATE NLBudgetInfo";
      sqlText = String.Format("{0} Set BudgetTypeID=?", sqlText);
      AddIntParameter(cmd, _budgetTypeID.CurrentValue);
      sqlText = String.Format("{0}, NominalCode=?", sqlText);
      AddIntParameter(cmd, _nominalCode.CurrentValue);
      sqlText = String.Format("{0}, NominalCodeName=?", sqlText);
      AddStringParameter(cmd, _nominalCodeName.CurrentValue);
      sqlText = String.Format("{0}, Department=?", sqlText);
      AddStringParameter(cmd, _department.CurrentValue);
      sqlText = String.Format("{0}, DepartmentName=?", sqlText);
      AddStringParameter(cmd, _departmentName.CurrentValue);
      sqlText = String.Format("{0}, Period=?", sqlText);
      AddIntParameter(cmd, _period.CurrentValue);
      sqlText = String.Format("{0}, [Year]=?", sqlText);
      AddIntParameter(cmd, _year.CurrentValue);
      sqlText = String.Format("{0}, YearPeriod=?", sqlText);
      AddIntParameter(cmd, _yearPeriod.CurrentValue);
      sqlText = String.Format("{0}, Balance=?", sqlText);
      AddDecimalParameter(cmd, _balance.CurrentValue);
      sqlText = String.Format("{0}, CurrentActual=?", sqlText);
      AddDecimalParameter(cmd, _currentActual.CurrentValue);
      sqlText = String.Format("{0}, CurrentBudget=?", sqlText);
      AddDecimalParameter(cmd, _currentBudget.CurrentValue);
      sqlText = String.Format("{0}, PreviousActual=?", sqlText);
      AddDecimalParameter(cmd, _previousActual.CurrentValue);
      sqlText = String.Format("{0}, PreviousBudget=?", sqlText);
      AddDecimalParameter(cmd, _previousBudget.CurrentValue);
      sqlText = String.Format("{0}, TranNumber=?", sqlText);
      AddIntParameter(cmd, _tranNumber.CurrentValue);
      sqlText = String.Format("{0}, TranDate=?", sqlText);
      AddDateParameter(cmd, _tranDate.CurrentValue);
      sqlText = String.Format("{0}, TranType=?", sqlText);
      AddStringParameter(cmd, _tranType.CurrentValue);
      sqlText = String.Format("{0}, TranReference=?", sqlText);
      AddStringParameter(cmd, _tranReference.CurrentValue);
      sqlText = String.Format("{0}, SyncDate=?", sqlText);
      AddDateParameter(cmd, _syncDate.CurrentValue);
      sqlText = String.Format("{0}, SyncBy=?", sqlText);
      AddStringParameter(cmd, _syncBy.CurrentValue);
      // The key goes last because its placeholder is the last "?" in the statement. The row it
      // targets is the one whose BudgetInfoID equals the current key value, which is 0 on an
      // object that was never loaded or inserted.
      sqlText = String.Format("{0} where BudgetInfoID=?", sqlText);
      AddIntParameter(cmd, _budgetInfoID.CurrentValue);
      cmd.CommandText = sqlText;
    }
    private void InitDeleteCommand(OleDbCommand cmd) {
      // This uses the constants, so the table name arrives already bracketed, and the resulting
      // statement is "Delete from [NLBudgetInfo] where BudgetInfoID=?".
      string sqlText = "Delete from {0} where {1}=?";
      sqlText = String.Format(sqlText, TABLE_NAME, FIELD_BUDGETINFOID);
      AddIntParameter(cmd, _budgetInfoID.CurrentValue);
      cmd.CommandText = sqlText;
    }
    #endregion
    #region Parameters
    private void AddIntParameter(OleDbCommand cmd, object value) {
      // Every parameter is named "?" to match OleDb's positional placeholders. Convert.ToInt32
      // accepts an int, a numeric string such as the identity text, or null, which becomes 0.
      cmd.Parameters.Add("?", OleDbType.Integer).Value = Convert.ToInt32(value);
    }
    private void AddDecimalParameter(OleDbCommand cmd, object value) {
      // Convert.ToDecimal turns null into 0 and passes boxed decimals from the reader through
      // unchanged.
      cmd.Parameters.Add("?", OleDbType.Decimal).Value = Convert.ToDecimal(value);
    }
    private void AddDateParameter(OleDbCommand cmd, object value) {
      // A null value becomes DateTime.MinValue under Convert.ToDateTime, and a date string is
      // parsed with the current culture.
      cmd.Parameters.Add("?", OleDbType.Date).Value = Convert.ToDateTime(value);
    }
    private void AddStringParameter(OleDbCommand cmd, object value) {
      // Strings are sent as VarWChar; a null value becomes an empty string through
      // Convert.ToString, so the column receives "" rather than NULL.
      cmd.Parameters.Add("?", OleDbType.VarWChar).Value = Convert.ToString(value);
    }
    #endregion
    #endregion // Methods
  }
}
