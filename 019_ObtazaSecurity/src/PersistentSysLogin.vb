' Maps one row of the [SysLogin] table onto an object whose columns are each held in a DataField
' that keeps a current and an original value. The constructor registers the DataFields in the
' inherited _fields collection and then loads defaults. Populate copies a SqlDataReader row into
' the fields and marks the object Unchanged, while each property setter flags the object Modified
' when the new value differs. Update reads the inherited row state to pick an insert, update or
' delete stored procedure, validates the fields for insert and update, runs the command on the
' connection and transaction held by _serverConnection, and marks the object Unchanged again.
' ValidateField and the parameter builders depend on the lengths and nullability that SetDefaults
' sets up.
Imports System.Data.SqlClient

Imports Obtaza.Data.Core
Imports Obtaza.CodeBase

''' <summary>
''' Relies on the inherited _fields, _dataRowState, _serverConnection and DataStateChanged, none of
''' which is declared in this class.
''' </summary>
Public Class PersistentSysLogin
	Inherits BaseDataObject

	''' <summary>
	''' Builds a new, unsaved record. In VB the field initializers below run right after MyBase.New,
	''' so every DataField object exists before InitializeDataFieldCollection adds it to _fields.
	''' </summary>
	Public Sub New()
		MyBase.New()
		InitializeDataFieldCollection()
		' Runs after registration and sets each field's starting value, nullability and maximum
		' length, which ValidateField later reads.
		SetDefaults()
	End Sub


#Region "DataField Collection"

#Region "DataField Constants"

	''' <summary>
	''' Kept in brackets as written in SQL; in this class it only labels the AvValidationException
	''' thrown by ValidateField.
	''' </summary>
	Public Const TABLE_NAME As String = "[SysLogin]"

	''' <summary>
	''' Each FIELD constant serves as the DataField name, the column name read in Populate and the
	''' stored procedure parameter name, so renaming one means renaming the column and the procedure
	''' parameters to match.
	''' </summary>
	Public Const FIELD_SYSUSERID As String = "SysUserID"
	Public Const FIELD_LOGINNAME As String = "LoginName"
	Public Const FIELD_PASSWORD As String = "Password"
	Public Const FIELD_PINNO As String = "PinNo"
	Public Const FIELD_DISABLED As String = "Disabled"
	Public Const FIELD_LOGGEDIN As String = "LoggedIn"
	Public Const FIELD_WORKSTATIONNAME As String = "WorkStationName"
	Public Const FIELD_BUILTIN As String = "BuiltIn"
	Public Const FIELD_DATELOGGEDIN As String = "DateLoggedIn"
	Public Const FIELD_DATELOGGEDOUT As String = "DateLoggedOut"
	Public Const FIELD_ALLOWPASSWORDCHANGE As String = "AllowPasswordChange"
	Public Const FIELD_PASSWORDNEVEREXPIRES As String = "PasswordNeverExpires"
	Public Const FIELD_CHANGEPASSWORDONNEXTLOGON As String = "ChangePasswordOnNextLogon"
	Public Const FIELD_DATEPASSWORDCHANGED As String = "DatePasswordChanged"
	Public Const FIELD_PASSWORDRENEWAFTER As String = "PasswordRenewAfter"
	Public Const FIELD_ACCOUNTEXPIRYDATE As String = "AccountExpiryDate"
	Public Const FIELD_DATELASTMODIFIED As String = "DateLastModified"
	Public Const FIELD_MODIFIEDBY As String = "ModifiedBy"
	Public Const FIELD_DATECREATED As String = "DateCreated"
	Public Const FIELD_NOTES As String = "Notes"
	Public Const FIELD_SYSNOTES As String = "SysNotes"
	Public Const FIELD_RECORDTIMESTAMP As String = "RecordTimeStamp"

#End Region

#Region "Variable Declarations"

	''' <summary>
	''' Each column is a DataField that carries its CLR type; only _sysUserID passes True as the
	''' third constructor argument. The fields are Protected so that subclasses can reach them.
	''' </summary>
	Protected _sysUserID As DataField = _
		New DataField(FIELD_SYSUSERID, GetType(Int64), True)
	Protected _loginName As DataField = _
		New DataField(FIELD_LOGINNAME, GetType(String), False)
	Protected _password As DataField = _
		New DataField(FIELD_PASSWORD, GetType(String), False)
	Protected _pinNo As DataField = _
		New DataField(FIELD_PINNO, GetType(String), False)
	Protected _disabled As DataField = _
		New DataField(FIELD_DISABLED, GetType(Boolean), False)
	Protected _loggedIn As DataField = _
		New DataField(FIELD_LOGGEDIN, GetType(Boolean), False)
	Protected _workStationName As DataField = _
		New DataField(FIELD_WORKSTATIONNAME, GetType(String), False)
	Protected _builtIn As DataField = _
		New DataField(FIELD_BUILTIN, GetType(Boolean), False)
	Protected _dateLoggedIn As DataField = _
		New DataField(FIELD_DATELOGGEDIN, GetType(DateTime), False)
	Protected _dateLoggedOut As DataField = _
		New DataField(FIELD_DATELOGGEDOUT, GetType(DateTime), False)
	Protected _allowPasswordChange As DataField = _
		New DataField(FIELD_ALLOWPASSWORDCHANGE, GetType(Boolean), False)
	Protected _passwordNeverExpires As DataField = _
		New DataField(FIELD_PASSWORDNEVEREXPIRES, GetType(Boolean), False)
	Protected _changePasswordOnNextLogon As DataField = _
		New DataField( _
		FIELD_CHANGEPASSWORDONNEXTLOGON, GetType(Boolean), False)
	Protected _datePasswordChanged As DataField = _
		New DataField(FIELD_DATEPASSWORDCHANGED, GetType(DateTime), False)
	Protected _passwordRenewAfter As DataField = _
		New DataField(FIELD_PASSWORDRENEWAFTER, GetType(Int32), False)
	Protected _accountExpiryDate As DataField = _
		New DataField(FIELD_ACCOUNTEXPIRYDATE, GetType(DateTime), False)
	Protected _dateLastModified As DataField = _
		New DataField(FIELD_DATELASTMODIFIED, GetType(DateTime), False)
	Protected _modifiedBy As DataField = _
		New DataField(FIELD_MODIFIEDBY, GetType(String), False)
	Protected _dateCreated As DataField = _
		New DataField(FIELD_DATECREATED, GetType(DateTime), False)
	Protected _notes As DataField = _
		New DataField(FIELD_NOTES, GetType(String), False)
	Protected _sysNotes As DataField = _
		New DataField(FIELD_SYSNOTES, GetType(String), False)
	Protected _recordTimeStamp As DataField = _
		New DataField(FIELD_RECORDTIMESTAMP, GetType(DateTime), False)

#End Region

#Region "Property Implementation"

	''' <summary>
	''' Getters convert the stored Object back to the typed value, so a field still holding Nothing,
	''' as _sysUserID does after SetDefaults, comes back from CType as 0. Every setter below follows
	''' one pattern: a late-bound comparison with the current value calls DataStateChanged only on a
	''' real change, then the value is stored and IsDirty is set to True whether or not it differed.
	''' </summary>
	Public Property SysUserID() As Int64
		Get
			Return CType(_sysUserID.CurrentValue, Int64)
		End Get
		Set(ByVal value As Int64)
			' The change is reported before the value is stored, so DataStateChanged runs while
			' the object still holds the old value; setting SysUserID to 42 on a fresh object
			' compares the Nothing default against 42 first.
			If _sysUserID.CurrentValue <> value Then _
				DataStateChanged(DataRowState.Modified, FIELD_SYSUSERID)
			_sysUserID.CurrentValue = value
			_sysUserID.IsDirty = True
		End Set
	End Property


	''' <summary>
	''' SetDefaults marks LoginName non-nullable with a 30-character cap, so a blank or 31-character
	''' name fails ValidateField on insert or update.
	''' </summary>
	Public Property LoginName() As String
		Get
			Return CType(_loginName.CurrentValue, String)
		End Get
		Set(ByVal value As String)
			If _loginName.CurrentValue <> value Then _
				DataStateChanged(DataRowState.Modified, FIELD_LOGINNAME)
			_loginName.CurrentValue = value
			_loginName.IsDirty = True
		End Set
	End Property


	''' <summary>
	''' Stored and sent as given; SetDefaults caps it at 50 characters, matching the VarChar(50)
	''' parameter.
	''' </summary>
	Public Property Password() As String
		Get
			Return CType(_password.CurrentValue, String)
		End Get
		Set(ByVal value As String)
			If _password.CurrentValue <> value Then _
				DataStateChanged(DataRowState.Modified, FIELD_PASSWORD)
			_password.CurrentValue = value
			_password.IsDirty = True
		End Set
	End Property


	''' <summary>
	''' Capped at 15 characters by SetDefaults, the same size as its VarChar parameter.
	''' </summary>
	Public Property PinNo() As String
		Get
			Return CType(_pinNo.CurrentValue, String)
		End Get
		Set(ByVal value As String)
			If _pinNo.CurrentValue <> value Then _
				DataStateChanged(DataRowState.Modified, FIELD_PINNO)
			_pinNo.CurrentValue = value
			_pinNo.IsDirty = True
		End Set
	End Property


	''' <summary>
	''' Non-nullable like the other Boolean flags, but ValidateField checks only String and DateTime
	''' fields, so a Boolean value always passes.
	''' </summary>
	Public Property Disabled() As Boolean
		Get
			Return CType(_disabled.CurrentValue, Boolean)
		End Get
		Set(ByVal value As Boolean)
			If _disabled.CurrentValue <> value Then _
				DataStateChanged(DataRowState.Modified, FIELD_DISABLED)
			_disabled.CurrentValue = value
			_disabled.IsDirty = True
		End Set
	End Property


	Public Property LoggedIn() As Boolean
		Get
			Return CType(_loggedIn.CurrentValue, Boolean)
		End Get
		Set(ByVal value As Boolean)
			If _loggedIn.CurrentValue <> value Then _
				DataStateChanged(DataRowState.Modified, FIELD_LOGGEDIN)
			_loggedIn.CurrentValue = value
			_loggedIn.IsDirty = True
		End Set
	End Property


	''' <summary>
	''' Capped at 50 characters, checked by ValidateField on insert and update.
	''' </summary>
	Public Property WorkStationName() As String
		Get
			Return CType(_workStationName.CurrentValue, String)
		End Get
		Set(ByVal value As String)
			If _workStationName.CurrentValue <> value Then _
				DataStateChanged(DataRowState.Modified, FIELD_WORKSTATIONNAME)
			_workStationName.CurrentValue = value
			_workStationName.IsDirty = True
		End Set
	End Property


	Public Property BuiltIn() As Boolean
		Get
			Return CType(_builtIn.CurrentValue, Boolean)
		End Get
		Set(ByVal value As Boolean)
			If _builtIn.CurrentValue <> value Then _
				DataStateChanged(DataRowState.Modified, FIELD_BUILTIN)
			_builtIn.CurrentValue = value
			_builtIn.IsDirty = True
		End Set
	End Property


	''' <summary>
	''' Defaults to MyDateTime.MinValue; because SetDefaults does not set this field to
	''' non-nullable, ValidateField does not reject that minimum here.
	''' </summary>
	Public Property DateLoggedIn() As DateTime
		Get
			Return CType(_dateLoggedIn.CurrentValue, DateTime)
		End Get
		Set(ByVal value As DateTime)
			If _dateLoggedIn.CurrentValue <> value Then _
				DataStateChanged(DataRowState.Modified, FIELD_DATELOGGEDIN)
			_dateLoggedIn.CurrentValue = value
			_dateLoggedIn.IsDirty = True
		End Set
	End Property


	Public Property DateLoggedOut() As DateTime
		Get
			Return CType(_dateLoggedOut.CurrentValue, DateTime)
		End Get
		Set(ByVal value As DateTime)
			If _dateLoggedOut.CurrentValue <> value Then _
				DataStateChanged(DataRowState.Modified, FIELD_DATELOGGEDOUT)
			_dateLoggedOut.CurrentValue = value
			_dateLoggedOut.IsDirty = True
		End Set
	End Property


	Public Property AllowPasswordChange() As Boolean
		Get
			Return CType(_allowPasswordChange.CurrentValue, Boolean)
		End Get
		Set(ByVal value As Boolean)
			If _allowPasswordChange.CurrentValue <> value Then _
				DataStateChanged(DataRowState.Modified, FIELD_ALLOWPASSWORDCHANGE)
			_allowPasswordChange.CurrentValue = value
			_allowPasswordChange.IsDirty = True
		End Set
	End Property


	Public Property PasswordNeverExpires() As Boolean
		Get
			Return CType(_passwordNeverExpires.CurrentValue, Boolean)
		End Get
		Set(ByVal value As Boolean)
			If _passwordNeverExpires.CurrentValue <> value Then _
				DataStateChanged(DataRowState.Modified, FIELD_PASSWORDNEVEREXPIRES)
			_passwordNeverExpires.CurrentValue = value
			_passwordNeverExpires.IsDirty = True
		End Set
	End Property


	Public Property ChangePasswordOnNextLogon() As Boolean
		Get
			Return CType(_changePasswordOnNextLogon.CurrentValue, Boolean)
		End Get
		Set(ByVal value As Boolean)
			If _changePasswordOnNextLogon.CurrentValue <> value Then _
				DataStateChanged(DataRowState.Modified, FIELD_CHANGEPASSWORDONNEXTLOGON)
			_changePasswordOnNextLogon.CurrentValue = value
			_changePasswordOnNextLogon.IsDirty = True
		End Set
	End Property


	Public Property DatePasswordChanged() As DateTime
		Get
			Return CType(_datePasswordChanged.CurrentValue, DateTime)
		End Get
		Set(ByVal value As DateTime)
			If _datePasswordChanged.CurrentValue <> value Then _
				DataStateChanged(DataRowState.Modified, FIELD_DATEPASSWORDCHANGED)
			_datePasswordChanged.CurrentValue = value
			_datePasswordChanged.IsDirty = True
		End Set
	End Property


	''' <summary>
	''' An Integer property over an Int32 DataField; it defaults to 0 and, although non-nullable, is
	''' not checked by ValidateField.
	''' </summary>
	Public Property PasswordRenewAfter() As Integer
		Get
			Return CType(_passwordRenewAfter.CurrentValue, Int32)
		End Get
		Set(ByVal value As Integer)
			If _passwordRenewAfter.CurrentValue <> value Then _
				DataStateChanged(DataRowState.Modified, FIELD_PASSWORDRENEWAFTER)
			_passwordRenewAfter.CurrentValue = value
			_passwordRenewAfter.IsDirty = True
		End Set
	End Property


	Public Property AccountExpiryDate() As DateTime
		Get
			Return CType(_accountExpiryDate.CurrentValue, DateTime)
		End Get
		Set(ByVal value As DateTime)
			If _accountExpiryDate.CurrentValue <> value Then _
				DataStateChanged(DataRowState.Modified, FIELD_ACCOUNTEXPIRYDATE)
			_accountExpiryDate.CurrentValue = value
			_accountExpiryDate.IsDirty = True
		End Set
	End Property


	Public Property DateLastModified() As DateTime
		Get
			Return CType(_dateLastModified.CurrentValue, DateTime)
		End Get
		Set(ByVal value As DateTime)
			If _dateLastModified.CurrentValue <> value Then _
				DataStateChanged(DataRowState.Modified, FIELD_DATELASTMODIFIED)
			_dateLastModified.CurrentValue = value
			_dateLastModified.IsDirty = True
		End Set
	End Property


	''' <summary>
	''' Capped at 30 characters, the same size as its VarChar parameter.
	''' </summary>
	Public Property ModifiedBy() As String
		Get
			Return CType(_modifiedBy.CurrentValue, String)
		End Get
		Set(ByVal value As String)
			If _modifiedBy.CurrentValue <> value Then _
				DataStateChanged(DataRowState.Modified, FIELD_MODIFIEDBY)
			_modifiedBy.CurrentValue = value
			_modifiedBy.IsDirty = True
		End Set
	End Property


	''' <summary>
	''' DateCreated is set to non-nullable in SetDefaults, so it must be assigned before an insert:
	''' left at MyDateTime.MinValue it adds an AvInvalidDataException.
	''' </summary>
	Public Property DateCreated() As DateTime
		Get
			Return CType(_dateCreated.CurrentValue, DateTime)
		End Get
		Set(ByVal value As DateTime)
			If _dateCreated.CurrentValue <> value Then _
				DataStateChanged(DataRowState.Modified, FIELD_DATECREATED)
			_dateCreated.CurrentValue = value
			_dateCreated.IsDirty = True
		End Set
	End Property


	''' <summary>
	''' Set to non-nullable in SetDefaults, so an empty or all-space Notes fails validation; it
	''' needs at least one non-space character and at most 255 characters.
	''' </summary>
	Public Property Notes() As String
		Get
			Return CType(_notes.CurrentValue, String)
		End Get
		Set(ByVal value As String)
			If _notes.CurrentValue <> value Then _
				DataStateChanged(DataRowState.Modified, FIELD_NOTES)
			_notes.CurrentValue = value
			_notes.IsDirty = True
		End Set
	End Property


	''' <summary>
	''' Capped at 255 characters.
	''' </summary>
	Public Property SysNotes() As String
		Get
			Return CType(_sysNotes.CurrentValue, String)
		End Get
		Set(ByVal value As String)
			If _sysNotes.CurrentValue <> value Then _
				DataStateChanged(DataRowState.Modified, FIELD_SYSNOTES)
			_sysNotes.CurrentValue = value
			_sysNotes.IsDirty = True
		End Set
	End Property


	''' <summary>
	''' The value held here is never sent by Update: the insert sends DateTime.Now in its place and
	''' the update sends no timestamp at all.
	''' </summary>
	Public Property RecordTimeStamp() As DateTime
		Get
			Return CType(_recordTimeStamp.CurrentValue, DateTime)
		End Get
		Set(ByVal value As DateTime)
			If _recordTimeStamp.CurrentValue <> value Then _
				DataStateChanged(DataRowState.Modified, FIELD_RECORDTIMESTAMP)
			_recordTimeStamp.CurrentValue = value
			_recordTimeStamp.IsDirty = True
		End Set
	End Property

#End Region

#End Region

#Region "Overrides"


	''' <summary>
	''' Copies one reader row into the fields, setting both CurrentValue and OriginalValue so that
	''' the loaded values become the baseline. A DBNull column is skipped and its field keeps what
	''' it held before; on a new instance that is the SetDefaults value, so a NULL DateLoggedOut
	''' stays MyDateTime.MinValue. reader.Item throws for a column name missing from the result set,
	''' so the query feeding this reader must return every FIELD column. The setters are bypassed,
	''' so no DataStateChanged call happens here.
	''' </summary>
	Protected Overrides Sub Populate(ByVal reader As System.Data.SqlClient.SqlDataReader)
		If Not (IsDBNull(reader.Item(FIELD_SYSUSERID))) Then
			_sysUserID.CurrentValue = reader.Item(FIELD_SYSUSERID)
			_sysUserID.OriginalValue = reader.Item(FIELD_SYSUSERID)
		End If

		If Not (IsDBNull(reader.Item(FIELD_LOGINNAME))) Then
			_loginName.CurrentValue = reader.Item(FIELD_LOGINNAME)
			_loginName.OriginalValue = reader.Item(FIELD_LOGINNAME)
		End If

		If Not (IsDBNull(reader.Item(FIELD_PASSWORD))) Then
			_password.CurrentValue = reader.Item(FIELD_PASSWORD)
			_password.OriginalValue = reader.Item(FIELD_PASSWORD)
		End If

		If Not (IsDBNull(reader.Item(FIELD_PINNO))) Then
			_pinNo.CurrentValue = reader.Item(FIELD_PINNO)
			_pinNo.OriginalValue = reader.Item(FIELD_PINNO)
		End If

		If Not (IsDBNull(reader.Item(FIELD_DISABLED))) Then
			_disabled.CurrentValue = reader.Item(FIELD_DISABLED)
			_disabled.OriginalValue = reader.Item(FIELD_DISABLED)
		End If

		If Not (IsDBNull(reader.Item(FIELD_LOGGEDIN))) Then
			_loggedIn.CurrentValue = reader.Item(FIELD_LOGGEDIN)
			_loggedIn.OriginalValue = reader.Item(FIELD_LOGGEDIN)
		End If

		If Not (IsDBNull(reader.Item(FIELD_WORKSTATIONNAME))) Then
			_workStationName.CurrentValue = reader.Item(FIELD_WORKSTATIONNAME)
			_workStationName.OriginalValue = reader.Item(FIELD_WORKSTATIONNAME)
		End If

		If Not (IsDBNull(reader.Item(FIELD_BUILTIN))) Then
			_builtIn.CurrentValue = reader.Item(FIELD_BUILTIN)
			_builtIn.OriginalValue = reader.Item(FIELD_BUILTIN)
		End If

		If Not (IsDBNull(reader.Item(FIELD_DATELOGGEDIN))) Then
			_dateLoggedIn.CurrentValue = reader.Item(FIELD_DATELOGGEDIN)
			_dateLoggedIn.OriginalValue = reader.Item(FIELD_DATELOGGEDIN)
		End If

		If Not (IsDBNull(reader.Item(FIELD_DATELOGGEDOUT))) Then
			_dateLoggedOut.CurrentValue = reader.Item(FIELD_DATELOGGEDOUT)
			_dateLoggedOut.OriginalValue = reader.Item(FIELD_DATELOGGEDOUT)
		End If

		If Not (IsDBNull(reader.Item(FIELD_ALLOWPASSWORDCHANGE))) Then
			_allowPasswordChange.CurrentValue = reader.Item(FIELD_ALLOWPASSWORDCHANGE)
			_allowPasswordChange.OriginalValue = reader.Item(FIELD_ALLOWPASSWORDCHANGE)
		End If

		If Not (IsDBNull(reader.Item(FIELD_PASSWORDNEVEREXPIRES))) Then
			_passwordNeverExpires.CurrentValue = reader.Item(FIELD_PASSWORDNEVEREXPIRES)
			_passwordNeverExpires.OriginalValue = reader.Item(FIELD_PASSWORDNEVEREXPIRES)
		End If

		If Not (IsDBNull(reader.Item(FIELD_CHANGEPASSWORDONNEXTLOGON))) Then
			_changePasswordOnNextLogon.CurrentValue = reader.Item(FIELD_CHANGEPASSWORDONNEXTLOGON)
			_changePasswordOnNextLogon.OriginalValue = reader.Item(FIELD_CHANGEPASSWORDONNEXTLOGON)
		End If

		If Not (IsDBNull(reader.Item(FIELD_DATEPASSWORDCHANGED))) Then
			_datePasswordChanged.CurrentValue = reader.Item(FIELD_DATEPASSWORDCHANGED)
			_datePasswordChanged.OriginalValue = reader.Item(FIELD_DATEPASSWORDCHANGED)
		End If

		If Not (IsDBNull(reader.Item(FIELD_PASSWORDRENEWAFTER))) Then
			_passwordRenewAfter.CurrentValue = reader.Item(FIELD_PASSWORDRENEWAFTER)
			_passwordRenewAfter.OriginalValue = reader.Item(FIELD_PASSWORDRENEWAFTER)
		End If

		If Not (IsDBNull(reader.Item(FIELD_ACCOUNTEXPIRYDATE))) Then
			_accountExpiryDate.CurrentValue = reader.Item(FIELD_ACCOUNTEXPIRYDATE)
			_accountExpiryDate.OriginalValue = reader.Item(FIELD_ACCOUNTEXPIRYDATE)
		End If

		If Not (IsDBNull(reader.Item(FIELD_DATELASTMODIFIED))) Then
			_dateLastModified.CurrentValue = reader.Item(FIELD_DATELASTMODIFIED)
			_dateLastModified.OriginalValue = reader.Item(FIELD_DATELASTMODIFIED)
		End If

		If Not (IsDBNull(reader.Item(FIELD_MODIFIEDBY))) Then
			_modifiedBy.CurrentValue = reader.Item(FIELD_MODIFIEDBY)
			_modifiedBy.OriginalValue = reader.Item(FIELD_MODIFIEDBY)
		End If

		If Not (IsDBNull(reader.Item(FIELD_DATECREATED))) Then
			_dateCreated.CurrentValue = reader.Item(FIELD_DATECREATED)
			_dateCreated.OriginalValue = reader.Item(FIELD_DATECREATED)
		End If

		If Not (IsDBNull(reader.Item(FIELD_NOTES))) Then
			_notes.CurrentValue = reader.Item(FIELD_NOTES)
			_notes.OriginalValue = reader.Item(FIELD_NOTES)
		End If

		If Not (IsDBNull(reader.Item(FIELD_SYSNOTES))) Then
			_sysNotes.CurrentValue = reader.Item(FIELD_SYSNOTES)
			_sysNotes.OriginalValue = reader.Item(FIELD_SYSNOTES)
		End If

		If Not (IsDBNull(reader.Item(FIELD_RECORDTIMESTAMP))) Then
			_recordTimeStamp.CurrentValue = reader.Item(FIELD_RECORDTIMESTAMP)
			_recordTimeStamp.OriginalValue = reader.Item(FIELD_RECORDTIMESTAMP)
		End If

		' Assigned directly rather than through DataStateChanged, so a freshly loaded object
		' reports no pending change and Update on it exits at once.
		_dataRowState = DataRowState.Unchanged ' Reset DataRowState

	End Sub

	''' <summary>
	''' Sends at most one command per call, chosen by _dataRowState.
	''' </summary>
	Public Overrides Sub Update()

		' Returns before any command is created, so calling Update on a just-loaded or just-saved
		' object does no database work.
		If _dataRowState = DataRowState.Unchanged Then Exit Sub

		Using cmd As New SqlCommand

			' The connection and transaction belong to _serverConnection. The Using block disposes
			' only the command, which leaves the connection open for other objects that share the
			' same transaction.
			cmd.Connection = CType(_serverConnection.ActiveConnection, SqlConnection)
			cmd.CommandType = CommandType.StoredProcedure
			cmd.Transaction = _serverConnection.ActiveTransaction

			' Insert and update validate first, so an AvValidationException leaves both the
			' database and the row state untouched; delete skips validation because it sends only
			' the key.
			If _dataRowState = DataRowState.Added Then
				ValidateField()
				cmd.CommandText = "syslogin_Insert"
				InitAddParameters(cmd)
			ElseIf _dataRowState = DataRowState.Modified Then
				ValidateField()
				cmd.CommandText = "syslogin_Update"
				InitUpdateParameters(cmd)
			ElseIf _dataRowState = DataRowState.Deleted Then
				cmd.CommandText = "syslogin_DeleteByDbKey"
				InitDeleteParameters(cmd)
			End If

			' If the procedure raises an error, ExecuteNonQuery throws and the reset below is
			' skipped, so the object keeps its Added, Modified or Deleted state and Update can be
			' called again.
			cmd.ExecuteNonQuery()
		End Using
		' Reset DataRowState
		_dataRowState = DataRowState.Unchanged
	End Sub

#End Region

#Region "Methods"

	''' <summary>
	''' An Overridable hook called once per field by InitializeDataFieldCollection. A subclass can
	''' override it to skip or wrap a field, and any field it leaves out of _fields is also left out
	''' of ValidateField.
	''' </summary>
	Protected Overridable Sub OnAddingDataFieldToCollection(ByVal field As DataField)

		_fields.Add(field)

	End Sub

	''' <summary>
	''' The call order here fixes the order of _fields, so ValidateField visits the columns, and
	''' lists their exceptions, in this order. Because this runs from the constructor and calls an
	''' Overridable method, an override in a subclass runs before that subclass's own constructor
	''' body.
	''' </summary>
	Protected Sub InitializeDataFieldCollection()

		OnAddingDataFieldToCollection(_sysUserID)
		OnAddingDataFieldToCollection(_loginName)
		OnAddingDataFieldToCollection(_password)
		OnAddingDataFieldToCollection(_pinNo)
		OnAddingDataFieldToCollection(_disabled)
		OnAddingDataFieldToCollection(_loggedIn)
		OnAddingDataFieldToCollection(_workStationName)
		OnAddingDataFieldToCollection(_builtIn)
		OnAddingDataFieldToCollection(_dateLoggedIn)
		OnAddingDataFieldToCollection(_dateLoggedOut)
		OnAddingDataFieldToCollection(_allowPasswordChange)
		OnAddingDataFieldToCollection(_passwordNeverExpires)
		OnAddingDataFieldToCollection(_changePasswordOnNextLogon)
		OnAddingDataFieldToCollection(_datePasswordChanged)
		OnAddingDataFieldToCollection(_passwordRenewAfter)
		OnAddingDataFieldToCollection(_accountExpiryDate)
		OnAddingDataFieldToCollection(_dateLastModified)
		OnAddingDataFieldToCollection(_modifiedBy)
		OnAddingDataFieldToCollection(_dateCreated)
		OnAddingDataFieldToCollection(_notes)
		OnAddingDataFieldToCollection(_sysNotes)
		OnAddingDataFieldToCollection(_recordTimeStamp)
	End Sub

	''' <summary>
	''' Walks every field in _fields and collects all problems before throwing, so the caller gets
	''' one AvValidationException that lists every bad field rather than stopping at the first. Only
	''' String and DateTime fields are tested.
	''' </summary>
	Protected Overridable Sub ValidateField()
		Dim hasError As Boolean = False
		Dim exceptions As New List(Of AvDataException)
		For Each field As DataField In _fields
			' For a non-nullable String, a value that trims to empty counts as missing, so a
			' LoginName of three spaces adds an AvMissingDataException. For a non-nullable
			' DateTime, the MyDateTime minimum counts as unset, so a new record whose DateCreated
			' was never assigned adds an AvInvalidDataException.
			If Not field.Nullable Then
				If field.DataType Is GetType(String) Then
					If (field.CurrentValue).ToString.Trim = String.Empty Then
						hasError = True
						exceptions.Add(New AvMissingDataException(field))
					End If
				ElseIf field.DataType Is GetType(DateTime) Then
					If MyDateTime.IsMinValue(CType(field.CurrentValue, DateTime)) Then
						hasError = True
						exceptions.Add(New AvInvalidDataException(field))
					End If
				End If
			End If
			' The length test runs on every String field, whatever its nullability, and uses the
			' untrimmed value. A 256-character Notes exceeds its MaxLength of 255 and adds an
			' AvDataOverflowException, and so does a 31-character LoginName against its limit of
			' 30.
			If field.DataType Is GetType(String) AndAlso ((field.CurrentValue).ToString.Length) > field.MaxLength Then
				hasError = True
				exceptions.Add(New AvDataOverflowException(field))
			End If
		Next
		' The operation name and TABLE_NAME travel with the exception list, so handlers can report
		' which table failed.
		If hasError Then
			Throw New AvValidationException("Update", TABLE_NAME, exceptions)
		End If
	End Sub

	''' <summary>
	''' Gives each field a starting value with OriginalValue equal to CurrentValue, so a new object
	''' starts with no difference between the two. The MaxLength values match the VarChar sizes that
	''' the parameter builders declare. The Nullable flags decide what ValidateField rejects: among
	''' the string and date fields, LoginName, Notes and DateCreated are set to non-nullable here,
	''' so at least these three must be filled before an insert can pass validation.
	''' </summary>
	Private Sub SetDefaults()

		' Holds Nothing, not 0, until a database row or the setter supplies the key.
		_sysUserID.CurrentValue = Nothing
		_sysUserID.OriginalValue = _sysUserID.CurrentValue
		_sysUserID.Nullable = False
		_loginName.CurrentValue = String.Empty
		_loginName.OriginalValue = _loginName.CurrentValue
		_loginName.Nullable = False
		_loginName.MaxLength = 30
		_password.CurrentValue = String.Empty
		_password.OriginalValue = _password.CurrentValue
		_password.MaxLength = 50
		_pinNo.CurrentValue = String.Empty
		_pinNo.OriginalValue = _pinNo.CurrentValue
		_pinNo.MaxLength = 15
		_disabled.CurrentValue = False
		_disabled.OriginalValue = _disabled.CurrentValue
		_disabled.Nullable = False
		_loggedIn.CurrentValue = False
		_loggedIn.OriginalValue = _loggedIn.CurrentValue
		_loggedIn.Nullable = False
		_workStationName.CurrentValue = String.Empty
		_workStationName.OriginalValue = _workStationName.CurrentValue
		_workStationName.MaxLength = 50
		_builtIn.CurrentValue = False
		_builtIn.OriginalValue = _builtIn.CurrentValue
		_builtIn.Nullable = False
		' MyDateTime.MinValue is the marker that ValidateField's IsMinValue test looks for, so a
		' date field left at this default reads as unset.
		_dateLoggedIn.CurrentValue = MyDateTime.MinValue
		_dateLoggedIn.OriginalValue = _dateLoggedIn.CurrentValue
		_dateLoggedOut.CurrentValue = MyDateTime.MinValue
		_dateLoggedOut.OriginalValue = _dateLoggedOut.CurrentValue
		_allowPasswordChange.CurrentValue = False
		_allowPasswordChange.OriginalValue = _allowPasswordChange.CurrentValue
		_allowPasswordChange.Nullable = False
		_passwordNeverExpires.CurrentValue = False
		_passwordNeverExpires.OriginalValue = _passwordNeverExpires.CurrentValue
		_passwordNeverExpires.Nullable = False
		_changePasswordOnNextLogon.CurrentValue = False
		_changePasswordOnNextLogon.OriginalValue = _changePasswordOnNextLogon.CurrentValue
		_changePasswordOnNextLogon.Nullable = False
		_datePasswordChanged.CurrentValue = MyDateTime.MinValue
		_datePasswordChanged.OriginalValue = _datePasswordChanged.CurrentValue
		' Zero and non-nullable, but ValidateField does not examine Int32 fields, so 0 passes
		' validation.
		_passwordRenewAfter.CurrentValue = 0
		_passwordRenewAfter.OriginalValue = _passwordRenewAfter.CurrentValue
		_passwordRenewAfter.Nullable = False
		_accountExpiryDate.CurrentValue = MyDateTime.MinValue
		_accountExpiryDate.OriginalValue = _accountExpiryDate.CurrentValue
		_dateLastModified.CurrentValue = MyDateTime.MinValue
		_dateLastModified.OriginalValue = _dateLastModified.CurrentValue
		_modifiedBy.CurrentValue = String.Empty
		_modifiedBy.OriginalValue = _modifiedBy.CurrentValue
		_modifiedBy.MaxLength = 30
		_dateCreated.CurrentValue = MyDateTime.MinValue
		_dateCreated.OriginalValue = _dateCreated.CurrentValue
		_dateCreated.Nullable = False
		_notes.CurrentValue = String.Empty
		_notes.OriginalValue = _notes.CurrentValue
		_notes.Nullable = False
		_notes.MaxLength = 255
		_sysNotes.CurrentValue = String.Empty
		_sysNotes.OriginalValue = _sysNotes.CurrentValue
		_sysNotes.MaxLength = 255
		' Stamped with the local time at construction; Populate overwrites it when the row has a
		' value.
		_recordTimeStamp.CurrentValue = System.DateTime.Now
		_recordTimeStamp.OriginalValue = _recordTimeStamp.CurrentValue
	End Sub

	''' <summary>
	''' Sends every column's current value to syslogin_Insert. The SQL types mirror the DataField
	''' types (Int64 to BigInt, Boolean to Bit, DateTime to DateTime, String to VarChar with the
	''' SetDefaults length). The parameter names are the FIELD constants, so the procedure's
	''' parameter names must match them.
	''' </summary>
	Private Sub InitAddParameters(ByVal cmd As SqlCommand)

		cmd.Parameters.Add(FIELD_SYSUSERID, SqlDbType.BigInt)
		cmd.Parameters(FIELD_SYSUSERID).Value = _sysUserID.CurrentValue
		cmd.Parameters.Add(FIELD_LOGINNAME, SqlDbType.VarChar, 30)
		cmd.Parameters(FIELD_LOGINNAME).Value = _loginName.CurrentValue
		cmd.Parameters.Add(FIELD_PASSWORD, SqlDbType.VarChar, 50)
		cmd.Parameters(FIELD_PASSWORD).Value = _password.CurrentValue
		cmd.Parameters.Add(FIELD_PINNO, SqlDbType.VarChar, 15)
		cmd.Parameters(FIELD_PINNO).Value = _pinNo.CurrentValue
		cmd.Parameters.Add(FIELD_DISABLED, SqlDbType.Bit)
		cmd.Parameters(FIELD_DISABLED).Value = _disabled.CurrentValue
		cmd.Parameters.Add(FIELD_LOGGEDIN, SqlDbType.Bit)
		cmd.Parameters(FIELD_LOGGEDIN).Value = _loggedIn.CurrentValue
		cmd.Parameters.Add(FIELD_WORKSTATIONNAME, SqlDbType.VarChar, 50)
		cmd.Parameters(FIELD_WORKSTATIONNAME).Value = _workStationName.CurrentValue
		cmd.Parameters.Add(FIELD_BUILTIN, SqlDbType.Bit)
		cmd.Parameters(FIELD_BUILTIN).Value = _builtIn.CurrentValue
		cmd.Parameters.Add(FIELD_DATELOGGEDIN, SqlDbType.DateTime)
		cmd.Parameters(FIELD_DATELOGGEDIN).Value = _dateLoggedIn.CurrentValue
		cmd.Parameters.Add(FIELD_DATELOGGEDOUT, SqlDbType.DateTime)
		cmd.Parameters(FIELD_DATELOGGEDOUT).Value = _dateLoggedOut.CurrentValue
		cmd.Parameters.Add(FIELD_ALLOWPASSWORDCHANGE, SqlDbType.Bit)
		cmd.Parameters(FIELD_ALLOWPASSWORDCHANGE).Value = _allowPasswordChange.CurrentValue
		cmd.Parameters.Add(FIELD_PASSWORDNEVEREXPIRES, SqlDbType.Bit)
		cmd.Parameters(FIELD_PASSWORDNEVEREXPIRES).Value = _passwordNeverExpires.CurrentValue
		cmd.Parameters.Add(FIELD_CHANGEPASSWORDONNEXTLOGON, SqlDbType.Bit)
		cmd.Parameters(FIELD_CHANGEPASSWORDONNEXTLOGON).Value = _changePasswordOnNextLogon.CurrentValue
		cmd.Parameters.Add(FIELD_DATEPASSWORDCHANGED, SqlDbType.DateTime)
		cmd.Parameters(FIELD_DATEPASSWORDCHANGED).Value = _datePasswordChanged.CurrentValue
		cmd.Parameters.Add(FIELD_PASSWORDRENEWAFTER, SqlDbType.Int)
		cmd.Parameters(FIELD_PASSWORDRENEWAFTER).Value = _passwordRenewAfter.CurrentValue
		cmd.Parameters.Add(FIELD_ACCOUNTEXPIRYDATE, SqlDbType.DateTime)
		cmd.Parameters(FIELD_ACCOUNTEXPIRYDATE).Value = _accountExpiryDate.CurrentValue
		cmd.Parameters.Add(FIELD_DATELASTMODIFIED, SqlDbType.DateTime)
		cmd.Parameters(FIELD_DATELASTMODIFIED).Value = _dateLastModified.CurrentValue
		cmd.Parameters.Add(FIELD_MODIFIEDBY, SqlDbType.VarChar, 30)
		cmd.Parameters(FIELD_MODIFIEDBY).Value = _modifiedBy.CurrentValue
		cmd.Parameters.Add(FIELD_DATECREATED, SqlDbType.DateTime)
		cmd.Parameters(FIELD_DATECREATED).Value = _dateCreated.CurrentValue
		cmd.Parameters.Add(FIELD_NOTES, SqlDbType.VarChar, 255)
		cmd.Parameters(FIELD_NOTES).Value = _notes.CurrentValue
		cmd.Parameters.Add(FIELD_SYSNOTES, SqlDbType.VarChar, 255)
		cmd.Parameters(FIELD_SYSNOTES).Value = _sysNotes.CurrentValue
		cmd.Parameters.Add(FIELD_RECORDTIMESTAMP, SqlDbType.DateTime)
		' The timestamp sent is the time of the insert, not the value held in _recordTimeStamp.
		cmd.Parameters(FIELD_RECORDTIMESTAMP).Value = DateTime.Now
		' Registered with the ReturnValue direction, so the procedure's integer return code is
		' written into this parameter when ExecuteNonQuery completes.
		cmd.Parameters.Add("ReturnValue", SqlDbType.Int)
		cmd.Parameters("ReturnValue").Direction = ParameterDirection.ReturnValue

	End Sub


	''' <summary>
	''' Sends the same columns, types and sizes as the insert to syslogin_Update, but without
	''' RecordTimeStamp and the ReturnValue parameter. Every column is sent whatever its IsDirty
	''' flag, so the procedure always receives the full current row.
	''' </summary>
	Private Sub InitUpdateParameters(ByVal cmd As SqlCommand)

		cmd.Parameters.Add(FIELD_SYSUSERID, SqlDbType.BigInt)
		cmd.Parameters(FIELD_SYSUSERID).Value = _sysUserID.CurrentValue
		cmd.Parameters.Add(FIELD_LOGINNAME, SqlDbType.VarChar, 30)
		cmd.Parameters(FIELD_LOGINNAME).Value = _loginName.CurrentValue
		cmd.Parameters.Add(FIELD_PASSWORD, SqlDbType.VarChar, 50)
		cmd.Parameters(FIELD_PASSWORD).Value = _password.CurrentValue
		cmd.Parameters.Add(FIELD_PINNO, SqlDbType.VarChar, 15)
		cmd.Parameters(FIELD_PINNO).Value = _pinNo.CurrentValue
		cmd.Parameters.Add(FIELD_DISABLED, SqlDbType.Bit)
		cmd.Parameters(FIELD_DISABLED).Value = _disabled.CurrentValue
		cmd.Parameters.Add(FIELD_LOGGEDIN, SqlDbType.Bit)
		cmd.Parameters(FIELD_LOGGEDIN).Value = _loggedIn.CurrentValue
		cmd.Parameters.Add(FIELD_WORKSTATIONNAME, SqlDbType.VarChar, 50)
		cmd.Parameters(FIELD_WORKSTATIONNAME).Value = _workStationName.CurrentValue
		cmd.Parameters.Add(FIELD_BUILTIN, SqlDbType.Bit)
		cmd.Parameters(FIELD_BUILTIN).Value = _builtIn.CurrentValue
		cmd.Parameters.Add(FIELD_DATELOGGEDIN, SqlDbType.DateTime)
		cmd.Parameters(FIELD_DATELOGGEDIN).Value = _dateLoggedIn.CurrentValue
		cmd.Parameters.Add(FIELD_DATELOGGEDOUT, SqlDbType.DateTime)
		cmd.Parameters(FIELD_DATELOGGEDOUT).Value = _dateLoggedOut.CurrentValue
		cmd.Parameters.Add(FIELD_ALLOWPASSWORDCHANGE, SqlDbType.Bit)
		cmd.Parameters(FIELD_ALLOWPASSWORDCHANGE).Value = _allowPasswordChange.CurrentValue
		cmd.Parameters.Add(FIELD_PASSWORDNEVEREXPIRES, SqlDbType.Bit)
		cmd.Parameters(FIELD_PASSWORDNEVEREXPIRES).Value = _passwordNeverExpires.CurrentValue
		cmd.Parameters.Add(FIELD_CHANGEPASSWORDONNEXTLOGON, SqlDbType.Bit)
		cmd.Parameters(FIELD_CHANGEPASSWORDONNEXTLOGON).Value = _changePasswordOnNextLogon.CurrentValue
		cmd.Parameters.Add(FIELD_DATEPASSWORDCHANGED, SqlDbType.DateTime)
		cmd.Parameters(FIELD_DATEPASSWORDCHANGED).Value = _datePasswordChanged.CurrentValue
		cmd.Parameters.Add(FIELD_PASSWORDRENEWAFTER, SqlDbType.Int)
		cmd.Parameters(FIELD_PASSWORDRENEWAFTER).Value = _passwordRenewAfter.CurrentValue
		cmd.Parameters.Add(FIELD_ACCOUNTEXPIRYDATE, SqlDbType.DateTime)
		cmd.Parameters(FIELD_ACCOUNTEXPIRYDATE).Value = _accountExpiryDate.CurrentValue
		cmd.Parameters.Add(FIELD_DATELASTMODIFIED, SqlDbType.DateTime)
		cmd.Parameters(FIELD_DATELASTMODIFIED).Value = _dateLastModified.CurrentValue
		cmd.Parameters.Add(FIELD_MODIFIEDBY, SqlDbType.VarChar, 30)
		cmd.Parameters(FIELD_MODIFIEDBY).Value = _modifiedBy.CurrentValue
		cmd.Parameters.Add(FIELD_DATECREATED, SqlDbType.DateTime)
		cmd.Parameters(FIELD_DATECREATED).Value = _dateCreated.CurrentValue
		cmd.Parameters.Add(FIELD_NOTES, SqlDbType.VarChar, 255)
		cmd.Parameters(FIELD_NOTES).Value = _notes.CurrentValue
		cmd.Parameters.Add(FIELD_SYSNOTES, SqlDbType.VarChar, 255)
		cmd.Parameters(FIELD_SYSNOTES).Value = _sysNotes.CurrentValue

	End Sub


	''' <summary>
	''' Sends only the key to syslogin_DeleteByDbKey, so a delete needs SysUserID set, normally by
	''' Populate.
	''' </summary>
	Private Sub InitDeleteParameters(ByVal cmd As SqlCommand)

		cmd.Parameters.Add(FIELD_SYSUSERID, SqlDbType.BigInt)
		cmd.Parameters(FIELD_SYSUSERID).Value = _sysUserID.CurrentValue

	End Sub

#End Region

End Class
