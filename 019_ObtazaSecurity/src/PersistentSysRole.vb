' Maps one row of the SysRole table to an object that tracks its own edits, plus a generic
' collection that loads and deletes such rows. Each column is a DataField; the constructor first
' registers all eight in the base class's _fields collection and then gives them starting values,
' nullability and maximum lengths. Property setters report edits through DataStateChanged, and
' Populate fills the fields from a reader and marks the row Unchanged. Update reads the row state
' to choose an insert, update or delete stored procedure, runs it on the shared connection and
' transaction, and then marks the row Unchanged again.
Imports System
Imports System.Data
Imports System.Data.SqlClient


Imports Obtaza.Data.Core
Imports Obtaza.CodeBase


Public Class PersistentSysRole
	Inherits BaseDataObject

	' constants for table and field names
	Public Const TABLE_NAME As String = "[SysRole]"
	Public Const FIELD_SYSROLEID As String = "SysRoleID"
	Public Const FIELD_ROLENAME As String = "RoleName"
	Public Const FIELD_DESCRIPTION As String = "Description"
	Public Const FIELD_BUILTIN As String = "BuiltIn"
	Public Const FIELD_ENABLED As String = "Enabled"
	Public Const FIELD_DATECREATED As String = "DateCreated"
	Public Const FIELD_CREATEDBY As String = "CreatedBy"
	Public Const FIELD_RECORDTIMESTAMP As String = "RecordTimeStamp"

	' Protected member variables
	Protected _sysRoleID As DataField = New DataField(FIELD_SYSROLEID, GetType (Integer), True)
	Protected _roleName As DataField = New DataField(FIELD_ROLENAME, GetType (String), False)
	Protected _description As DataField = New DataField(FIELD_DESCRIPTION, GetType (String), False)
	Protected _builtIn As DataField = New DataField(FIELD_BUILTIN, GetType (Boolean), False)
	Protected _enabled As DataField = New DataField(FIELD_ENABLED, GetType (Boolean), False)
	Protected _dateCreated As DataField = New DataField(FIELD_DATECREATED, GetType (DateTime), False)
	Protected _createdBy As DataField = New DataField(FIELD_CREATEDBY, GetType (String), False)
	Protected _recordTimeStamp As DataField = New DataField(FIELD_RECORDTIMESTAMP, GetType (DateTime), False)

	''' <summary>
	''' Registration runs before SetDefaults, so any override of OnAddingDataFieldToCollection runs
	''' during construction and sees fields that do not yet have their default values.
	''' </summary>
	Public Sub New()
		MyBase.New()
		InitializeDataFieldCollection()
		SetDefaults()
	End Sub

	Public Property SysRoleID() As Integer
		Get
			Return CType(_sysRoleID.CurrentValue, Integer)
		End Get
		Set (ByVal Value As Integer)
			' A change of row state is reported only when the new value differs, but the field is
			' flagged dirty on every assignment; assigning 5 when SysRoleID is already 5 leaves
			' the row state alone and still sets IsDirty.
			If _sysRoleID.CurrentValue <> Value Then
				DataStateChanged(DataRowState.Modified, FIELD_SYSROLEID)
			End If
			_sysRoleID.CurrentValue = Value
			_sysRoleID.IsDirty = True
		End Set
	End Property

	Public Property RoleName() As String
		Get
			Return CType(_roleName.CurrentValue, String)
		End Get
		Set (ByVal Value As String)
			' Comparing Nothing with an empty string counts as equal here, so changing RoleName
			' from Nothing to "" does not change the row state.
			If _roleName.CurrentValue <> Value Then
				DataStateChanged(DataRowState.Modified, FIELD_ROLENAME)
			End If
			_roleName.CurrentValue = Value
			_roleName.IsDirty = True
		End Set
	End Property

	Public Property Description() As String
		Get
			Return CType(_description.CurrentValue, String)
		End Get
		Set (ByVal Value As String)
			If _description.CurrentValue <> Value Then
				DataStateChanged(DataRowState.Modified, FIELD_DESCRIPTION)
			End If
			_description.CurrentValue = Value
			_description.IsDirty = True
		End Set
	End Property

	Public Property BuiltIn() As Boolean
		Get
			Return CType(_builtIn.CurrentValue, Boolean)
		End Get
		Set (ByVal Value As Boolean)
			If _builtIn.CurrentValue <> Value Then
				DataStateChanged(DataRowState.Modified, FIELD_BUILTIN)
			End If
			_builtIn.CurrentValue = Value
			_builtIn.IsDirty = True
		End Set
	End Property

	Public Property Enabled() As Boolean
		Get
			Return CType(_enabled.CurrentValue, Boolean)
		End Get
		Set (ByVal Value As Boolean)
			If _enabled.CurrentValue <> Value Then
				DataStateChanged(DataRowState.Modified, FIELD_ENABLED)
			End If
			_enabled.CurrentValue = Value
			_enabled.IsDirty = True
		End Set
	End Property

	Public Property DateCreated() As DateTime
		Get
			Return CType(_dateCreated.CurrentValue, DateTime)
		End Get
		Set (ByVal Value As DateTime)
			If _dateCreated.CurrentValue <> Value Then
				DataStateChanged(DataRowState.Modified, FIELD_DATECREATED)
			End If
			_dateCreated.CurrentValue = Value
			_dateCreated.IsDirty = True
		End Set
	End Property

	Public Property CreatedBy() As String
		Get
			Return CType(_createdBy.CurrentValue, String)
		End Get
		Set (ByVal Value As String)
			If _createdBy.CurrentValue <> Value Then
				DataStateChanged(DataRowState.Modified, FIELD_CREATEDBY)
			End If
			_createdBy.CurrentValue = Value
			_createdBy.IsDirty = True
		End Set
	End Property

	Public Property RecordTimeStamp() As DateTime
		Get
			Return CType(_recordTimeStamp.CurrentValue, DateTime)
		End Get
		Set (ByVal Value As DateTime)
			If _recordTimeStamp.CurrentValue <> Value Then
				DataStateChanged(DataRowState.Modified, FIELD_RECORDTIMESTAMP)
			End If
			_recordTimeStamp.CurrentValue = Value
			_recordTimeStamp.IsDirty = True
		End Set
	End Property

	''' <summary>
	''' Assigns the DataFields directly instead of going through the properties, so loading a row
	''' never counts as an edit. A DBNull column is skipped and keeps its SetDefaults value; a NULL
	''' Description, for example, stays String.Empty.
	''' </summary>
	Protected Overrides Sub Populate(ByVal reader As SqlDataReader)
		If Not IsDBNull(reader.Item(FIELD_SYSROLEID)) Then
			_sysRoleID.CurrentValue = reader.Item(FIELD_SYSROLEID)
			_sysRoleID.OriginalValue = reader.Item(FIELD_SYSROLEID)
		End If
		If Not IsDBNull(reader.Item(FIELD_ROLENAME)) Then
			_roleName.CurrentValue = reader.Item(FIELD_ROLENAME)
			_roleName.OriginalValue = reader.Item(FIELD_ROLENAME)
		End If
		If Not IsDBNull(reader.Item(FIELD_DESCRIPTION)) Then
			_description.CurrentValue = reader.Item(FIELD_DESCRIPTION)
			_description.OriginalValue = reader.Item(FIELD_DESCRIPTION)
		End If
		If Not IsDBNull(reader.Item(FIELD_BUILTIN)) Then
			_builtIn.CurrentValue = reader.Item(FIELD_BUILTIN)
			_builtIn.OriginalValue = reader.Item(FIELD_BUILTIN)
		End If
		If Not IsDBNull(reader.Item(FIELD_ENABLED)) Then
			_enabled.CurrentValue = reader.Item(FIELD_ENABLED)
			_enabled.OriginalValue = reader.Item(FIELD_ENABLED)
		End If
		If Not IsDBNull(reader.Item(FIELD_DATECREATED)) Then
			_dateCreated.CurrentValue = reader.Item(FIELD_DATECREATED)
			_dateCreated.OriginalValue = reader.Item(FIELD_DATECREATED)
		End If
		If Not IsDBNull(reader.Item(FIELD_CREATEDBY)) Then
			_createdBy.CurrentValue = reader.Item(FIELD_CREATEDBY)
			_createdBy.OriginalValue = reader.Item(FIELD_CREATEDBY)
		End If
		If Not IsDBNull(reader.Item(FIELD_RECORDTIMESTAMP)) Then
			_recordTimeStamp.CurrentValue = reader.Item(FIELD_RECORDTIMESTAMP)
			_recordTimeStamp.OriginalValue = reader.Item(FIELD_RECORDTIMESTAMP)
		End If
		' Marks the freshly loaded row as matching the database, so a later Update does nothing
		' until a property changes.
		_dataRowState = DataRowState.Unchanged
	End Sub

	''' <summary>
	''' The operation comes only from _dataRowState: Added runs sysrole_Insert, Modified runs
	''' sysrole_Update, and Deleted runs sysrole_DeleteByDbKey. Inserts and updates are validated
	''' first, so a failed check throws before anything reaches the database.
	''' </summary>
	Public Overrides Sub Update()
		If _dataRowState = DataRowState.Unchanged Then
			' no need to do anything
			Return
		End If

		Using cmd As SqlCommand = New SqlCommand
			' The command joins whatever transaction the shared server connection currently has
			' open, so it commits or rolls back together with the other work on that connection.
			cmd.Connection = _serverConnection.ActiveConnection
			cmd.CommandType = CommandType.StoredProcedure
			cmd.Transaction = _serverConnection.ActiveTransaction

			If _dataRowState = DataRowState.Added Then
				' validate required fields
				ValidateField()
				' prepare command object with required parameters
				cmd.CommandText = "sysrole_Insert"
				InitAddParameters(cmd)

			ElseIf _dataRowState = DataRowState.Modified Then
				' validate required fields
				ValidateField()
				' prepare command object with required parameters
				cmd.CommandText = "sysrole_Update"
				InitUpdateParameters(cmd)

			ElseIf _dataRowState = DataRowState.Deleted Then
				' prepare command object with required parameters
				cmd.CommandText = "sysrole_DeleteByDbKey"
				InitDeleteParameters(cmd)
			End If

			' If this throws, the reset to Unchanged below is skipped, so calling Update again
			' repeats the same operation.
			cmd.ExecuteNonQuery()
			' if this operation was an INSERT, get the value of the autonumber
			' field from the IDENTITY column on the SQL Server table
			If _dataRowState = DataRowState.Added Then
				' The insert procedure returns the new identity through its RETURN value, captured
				' by the "ReturnValue" parameter. It is stored as both the current and the
				' original value, so a later update or delete targets the new row.
				_sysRoleID.CurrentValue = cmd.Parameters("ReturnValue").Value
				_sysRoleID.OriginalValue = _sysRoleID.CurrentValue
			End If
		End Using
		' This also applies after a delete, which leaves the object Unchanged while still holding
		' the removed row's values.
		_dataRowState = DataRowState.Unchanged
	End Sub

	'**************************************************
	' DataField Collection
	' If you create custom fields in a partial class, you will need to
	' override this method and add your DataField objects to the FieldCollection
	' by calling the base class method and passing in your DataField object
	'**************************************************	
	Protected Overridable Sub OnAddingDataFieldToCollection(ByVal field As DataField)
		' Every field added here is also checked by ValidateField, because validation walks the
		' whole _fields collection.
		_fields.Add(field)
	End Sub

	Protected Sub InitializeDataFieldCollection()
		OnAddingDataFieldToCollection(_sysRoleID)
		OnAddingDataFieldToCollection(_roleName)
		OnAddingDataFieldToCollection(_description)
		OnAddingDataFieldToCollection(_builtIn)
		OnAddingDataFieldToCollection(_enabled)
		OnAddingDataFieldToCollection(_dateCreated)
		OnAddingDataFieldToCollection(_createdBy)
		OnAddingDataFieldToCollection(_recordTimeStamp)
	End Sub

	''' <summary>
	''' Collects every problem before throwing, so a single AvValidationException lists all bad
	''' fields together. Only String and DateTime fields are checked; Integer and Boolean fields
	''' always pass.
	''' </summary>
	Protected Overridable Sub ValidateField()
		Dim errorsExist As Boolean = False
		Dim exceptionList As List(Of AvDataException) = New List(Of AvDataException)
		Dim field As DataField

		For Each field In _fields
			If field.Nullable = False Then
				If field.DataType Is GetType (String) Then
					' Whitespace counts as missing: a RoleName of "   " trims to empty and adds an
					' AvMissingDataException.
					If field.CurrentValue.ToString().Trim() = String.Empty Then
						errorsExist = True
						exceptionList.Add(New AvMissingDataException(field))
					End If
				ElseIf field.DataType Is GetType (DateTime) Then
					' DateCreated starts at MyDateTime.MinValue, so a new role fails here until
					' the caller sets a real date.
					If MyDateTime.IsMinValue(CType(field.CurrentValue, DateTime)) Then
						errorsExist = True
						exceptionList.Add(New AvInvalidDataException(field))
					End If
				End If
			End If
			' The length limit applies to every string field, nullable or not. A 31-character
			' RoleName exceeds its MaxLength of 30 and adds an AvDataOverflowException.
			If field.DataType Is GetType (String) Then
				If field.CurrentValue.ToString().Length > field.MaxLength Then
					errorsExist = True
					exceptionList.Add(New AvDataOverflowException(field))
				End If
			End If
		Next

		If errorsExist Then
			Throw New AvValidationException("Update", TABLE_NAME, exceptionList)
		End If
	End Sub

	''' <summary>
	''' Each original value is set equal to its current value, so a new object starts with no
	''' difference between the two. The MaxLength values match the VarChar sizes used for the
	''' command parameters.
	''' </summary>
	Private Sub SetDefaults()
		_sysRoleID.CurrentValue = 0
		_sysRoleID.OriginalValue = _sysRoleID.CurrentValue
		_sysRoleID.Nullable = False
		_sysRoleID.IsIdentity = True
		_roleName.CurrentValue = String.Empty
		_roleName.OriginalValue = _roleName.CurrentValue
		_roleName.Nullable = False
		_roleName.MaxLength = 30
		_description.CurrentValue = String.Empty
		_description.OriginalValue = _description.CurrentValue
		_description.Nullable = False
		_description.MaxLength = 100
		_builtIn.CurrentValue = False
		_builtIn.OriginalValue = _builtIn.CurrentValue
		_builtIn.Nullable = False
		_enabled.CurrentValue = False
		_enabled.OriginalValue = _enabled.CurrentValue
		_enabled.Nullable = False
		_dateCreated.CurrentValue = MyDateTime.MinValue
		_dateCreated.OriginalValue = _dateCreated.CurrentValue
		_dateCreated.Nullable = False
		_createdBy.CurrentValue = String.Empty
		_createdBy.OriginalValue = _createdBy.CurrentValue
		_createdBy.Nullable = False
		_createdBy.MaxLength = 30
		' RecordTimeStamp is never sent from this field: inserts send the time of the insert and
		' updates omit it.
		_recordTimeStamp.CurrentValue = DateTime.Now
		_recordTimeStamp.OriginalValue = _recordTimeStamp.CurrentValue
	End Sub

	''' <summary>
	''' SysRoleID is left out because it is an identity column; the database assigns it, and the
	''' return value reports it back.
	''' </summary>
	Private Sub InitAddParameters(ByVal cmd As SqlCommand)
		cmd.Parameters.Add(FIELD_ROLENAME, SqlDbType.VarChar, 30)
		cmd.Parameters(FIELD_ROLENAME).Value = _roleName.CurrentValue
		cmd.Parameters.Add(FIELD_DESCRIPTION, SqlDbType.VarChar, 100)
		cmd.Parameters(FIELD_DESCRIPTION).Value = _description.CurrentValue
		cmd.Parameters.Add(FIELD_BUILTIN, SqlDbType.Bit)
		cmd.Parameters(FIELD_BUILTIN).Value = _builtIn.CurrentValue
		cmd.Parameters.Add(FIELD_ENABLED, SqlDbType.Bit)
		cmd.Parameters(FIELD_ENABLED).Value = _enabled.CurrentValue
		cmd.Parameters.Add(FIELD_DATECREATED, SqlDbType.DateTime)
		cmd.Parameters(FIELD_DATECREATED).Value = _dateCreated.CurrentValue
		cmd.Parameters.Add(FIELD_CREATEDBY, SqlDbType.VarChar, 30)
		cmd.Parameters(FIELD_CREATEDBY).Value = _createdBy.CurrentValue
		cmd.Parameters.Add(FIELD_RECORDTIMESTAMP, SqlDbType.DateTime)
		' This stamps the moment of insertion, not the object's creation time, and the field
		' itself is not updated with it.
		cmd.Parameters(FIELD_RECORDTIMESTAMP).Value = DateTime.Now
		cmd.Parameters.Add("ReturnValue", SqlDbType.Int)
		cmd.Parameters("ReturnValue").Direction = ParameterDirection.ReturnValue
	End Sub

	''' <summary>
	''' Identifies the row by SysRoleID and sends every other column except RecordTimeStamp.
	''' </summary>
	Private Sub InitUpdateParameters(ByVal cmd As SqlCommand)
		cmd.Parameters.Add(FIELD_SYSROLEID, SqlDbType.Int)
		cmd.Parameters(FIELD_SYSROLEID).Value = _sysRoleID.CurrentValue
		cmd.Parameters.Add(FIELD_ROLENAME, SqlDbType.VarChar, 30)
		cmd.Parameters(FIELD_ROLENAME).Value = _roleName.CurrentValue
		cmd.Parameters.Add(FIELD_DESCRIPTION, SqlDbType.VarChar, 100)
		cmd.Parameters(FIELD_DESCRIPTION).Value = _description.CurrentValue
		cmd.Parameters.Add(FIELD_BUILTIN, SqlDbType.Bit)
		cmd.Parameters(FIELD_BUILTIN).Value = _builtIn.CurrentValue
		cmd.Parameters.Add(FIELD_ENABLED, SqlDbType.Bit)
		cmd.Parameters(FIELD_ENABLED).Value = _enabled.CurrentValue
		cmd.Parameters.Add(FIELD_DATECREATED, SqlDbType.DateTime)
		cmd.Parameters(FIELD_DATECREATED).Value = _dateCreated.CurrentValue
		cmd.Parameters.Add(FIELD_CREATEDBY, SqlDbType.VarChar, 30)
		cmd.Parameters(FIELD_CREATEDBY).Value = _createdBy.CurrentValue
	End Sub

	Private Sub InitDeleteParameters(ByVal cmd As SqlCommand)
		cmd.Parameters.Add(FIELD_SYSROLEID, SqlDbType.Int)
		cmd.Parameters(FIELD_SYSROLEID).Value = _sysRoleID.CurrentValue
	End Sub


End Class

''' <summary>
''' Loads SysRole rows into a typed collection through the shared server object, and gives each new
''' item that same server so the item can save itself.
''' </summary>
Public Class PersistentSysRoleCollection(Of T)
	Inherits BaseDataObjectCollection(Of T)

	Public Sub New(ByVal serverConnection As ServerConnection)
		MyBase.New(serverConnection)
		_tableName = "[SysRole]"
	End Sub

	''' <summary>
	''' Uses the stored procedure when no default ordering is set. Otherwise it builds a text query;
	''' with _defaultOrderBy "Order By RoleName" the SQL becomes "Select * From [SysRole] Order By
	''' RoleName". The result of ProcessReader is returned directly, so an empty table never raises
	''' AvLoadFailedException here.
	''' </summary>
	Public Function Load() As Boolean
		Dim reader As SqlDataReader
		If _defaultOrderBy = String.Empty Then
			reader = _server.ExecuteProcAndReturnReader("sysrole_SelectAll")
		Else
			Dim cmd As SqlCommand = PrepareTextCommand(String.Format("Select * From {0} {1}", _tableName, _defaultOrderBy))
			reader = cmd.ExecuteReader
		End If
		Return ProcessReader(reader)
	End Function

	''' <summary>
	''' Turns an empty result into either an AvLoadFailedException or a False return, depending on
	''' _throwNoDataException.
	''' </summary>
	Private Function ProcessDataReader(ByVal reader As SqlDataReader) As Boolean
		If ProcessReader(reader) = False Then
			If _throwNoDataException Then
				Throw New AvLoadFailedException(_tableName)
			Else
				Return False
			End If
		End If
		Return True
	End Function

	''' <summary>
	''' Loads at most one role by its key and, unlike the parameterless Load, can throw when no row
	''' matches.
	''' </summary>
	Public Function Load(ByVal sysRoleID As Integer) As Boolean
		Dim cmd As SqlCommand = PrepareSpCommand("sysrole_SelectByDbKey")
		cmd.Parameters.Add("SysRoleID", SqlDbType.Int)
		cmd.Parameters("SysRoleID").Value = sysRoleID
		Return ProcessDataReader(cmd.ExecuteReader)
	End Function

	''' <summary>
	''' Deletes the row in the database at once through the same procedure that an item's Update
	''' uses for the Deleted state, without touching any item already held in this collection.
	''' </summary>
	Public Sub Delete(ByVal sysRoleID As Integer)
		Dim cmd As SqlCommand = PrepareSpCommand("sysrole_DeleteByDbKey")
		cmd.Parameters.Add("SysRoleID", SqlDbType.Int)
		cmd.Parameters("SysRoleID").Value = sysRoleID
		Dim rowsAffected As Integer = cmd.ExecuteNonQuery
	End Sub

	''' <summary>
	''' Attaches the collection's server to each newly added item so that its later Update has a
	''' database to use.
	''' </summary>
	Protected Overrides Function AddNewCore() As Object
		Dim sysRole As IPersistentObject = CType(MyBase.AddNewCore, IPersistentObject)
		sysRole.DBServer = _server
		Return sysRole
	End Function

End Class
