#Region " Machine Generated Code - Do Not Modify "

''' <summary>
''' Represents persistent data for the SysInfo table.
''' </summary>
Public Class PersistentSysInfo
	Inherits Obtaza.Data.Core.BaseDataObject

	#Region " Namespace Enabled ADO.NET Code "

	''' <summary>
	''' The name of the datatable associated with this object.
	''' </summary>
	Public Const TABLE_NAME As String = "[SysInfo]"

	''' <summary>
	''' These column-name constants are used as keys three ways: as reader.Item keys in Populate, as
	''' SqlParameter names in the Init*Parameters methods, and as the name passed to
	''' DataStateChanged. Renaming one constant changes all three uses together, so the table
	''' columns and the stored procedure parameters must keep the same spelling.
	''' </summary>
	Public Const FIELD_SYSTEMID As String = "SystemId"

	Public Const FIELD_PRODUCTNAME As String = "ProductName"

	Public Const FIELD_REGISTEREDCOMPANYNAME As String = "RegisteredCompanyName"

	Public Const FIELD_REGISTEREDUSERNAME As String = "RegisteredUserName"

	Public Const FIELD_PRODUCTDESCRIPTION As String = "ProductDescription"

	Public Const FIELD_MINORVERSION As String = "MinorVersion"

	Public Const FIELD_MAJORVERSION As String = "MajorVersion"

	Public Const FIELD_BUILDVERSION As String = "BuildVersion"

	Public Const FIELD_DATELASTUPDATED As String = "DateLastUpdated"

	Public Const FIELD_ERRORREPORTING As String = "ErrorReporting"

	Public Const FIELD_SUPPORTEMAILADDRESS As String = "SupportEmailAddress"

	Public Const FIELD_ISOFFLINE As String = "IsOffline"

	Public Const FIELD_MESSAGE As String = "Message"

	Public Const FIELD_INSTANCECOUNTER As String = "InstanceCounter"

	Public Const FIELD_NOTES As String = "Notes"

	''' <summary>
	''' Each DataField pairs a column name with its .NET type. ValidateField branches on that type
	''' (String or Date), and the SqlDbType chosen for the field in InitAddParameters and
	''' InitUpdateParameters has to agree with it. SystemId is the only field built with True as the
	''' third argument.
	''' </summary>
	Protected _systemId As Obtaza.Data.Core.DataField = New Obtaza.Data.Core.DataField(FIELD_SYSTEMID, GetType(Integer), True)

	Protected _productName As Obtaza.Data.Core.DataField = New Obtaza.Data.Core.DataField(FIELD_PRODUCTNAME, GetType(String), False)

	Protected _registeredCompanyName As Obtaza.Data.Core.DataField = New Obtaza.Data.Core.DataField(FIELD_REGISTEREDCOMPANYNAME, GetType(String), False)

	Protected _registeredUserName As Obtaza.Data.Core.DataField = New Obtaza.Data.Core.DataField(FIELD_REGISTEREDUSERNAME, GetType(String), False)

	Protected _productDescription As Obtaza.Data.Core.DataField = New Obtaza.Data.Core.DataField(FIELD_PRODUCTDESCRIPTION, GetType(String), False)

	Protected _minorVersion As Obtaza.Data.Core.DataField = New Obtaza.Data.Core.DataField(FIELD_MINORVERSION, GetType(Integer), False)

	Protected _majorVersion As Obtaza.Data.Core.DataField = New Obtaza.Data.Core.DataField(FIELD_MAJORVERSION, GetType(Integer), False)

	Protected _buildVersion As Obtaza.Data.Core.DataField = New Obtaza.Data.Core.DataField(FIELD_BUILDVERSION, GetType(Integer), False)

	Protected _dateLastUpdated As Obtaza.Data.Core.DataField = New Obtaza.Data.Core.DataField(FIELD_DATELASTUPDATED, GetType(Date), False)

	Protected _errorReporting As Obtaza.Data.Core.DataField = New Obtaza.Data.Core.DataField(FIELD_ERRORREPORTING, GetType(Boolean), False)

	Protected _supportEmailAddress As Obtaza.Data.Core.DataField = New Obtaza.Data.Core.DataField(FIELD_SUPPORTEMAILADDRESS, GetType(String), False)

	Protected _isOffline As Obtaza.Data.Core.DataField = New Obtaza.Data.Core.DataField(FIELD_ISOFFLINE, GetType(Boolean), False)

	Protected _message As Obtaza.Data.Core.DataField = New Obtaza.Data.Core.DataField(FIELD_MESSAGE, GetType(String), False)

	Protected _instanceCounter As Obtaza.Data.Core.DataField = New Obtaza.Data.Core.DataField(FIELD_INSTANCECOUNTER, GetType(Integer), False)

	Protected _notes As Obtaza.Data.Core.DataField = New Obtaza.Data.Core.DataField(FIELD_NOTES, GetType(String), False)

	''' <summary>
	''' The field objects already exist here because field initializers run before the constructor
	''' body. The collection is filled first and defaults are set second, so every field in _fields
	''' holds a typed default before any property getter or ValidateField can read it.
	''' </summary>
	Public Sub New()
		' Registration order sets the order in which ValidateField visits fields, so it sets the
		' order of the errors it collects.
		InitializeDataFieldCollection()
		' SetDefaults is private and runs once per instance, so a reused object keeps whatever
		' values Populate or the setters last gave it.
		SetDefaults()
	End Sub

	''' <summary>
	''' SystemId is the only value sent by InitDeleteParameters, so it is what identifies the row to
	''' the delete procedure.
	''' </summary>
	Public Property SystemId() As Integer
		Get
			' The getter unboxes CurrentValue. The cast cannot meet Nothing because SetDefaults
			' stores 0, and Populate only overwrites the value with non-null data.
			Return CType(_systemId.CurrentValue, Integer)
		End Get
		Set(ByVal value As Integer)
			' The row state is raised only when the value differs, but IsDirty is set
			' unconditionally. So assigning the same value marks the field dirty without changing
			' the row state. If the row was Unchanged, Update then still returns early.
			If _systemId.CurrentValue <> value Then DataStateChanged(DataRowState.Modified, FIELD_SYSTEMID)
			_systemId.CurrentValue = value
			_systemId.IsDirty = True
		End Set
	End Property

	Public Property ProductName() As String
		Get
			Return CType(_productName.CurrentValue, String)
		End Get
		Set(ByVal value As String)
			' The comparison runs against an Object-typed CurrentValue, so VB compares it
			' late-bound. For strings, VB treats Nothing and an empty string as equal here, so
			' assigning Nothing over the default empty string raises no state change.
			If _productName.CurrentValue <> value Then DataStateChanged(DataRowState.Modified, FIELD_PRODUCTNAME)
			_productName.CurrentValue = value
			' IsDirty is per field, while _dataRowState is per row. Update looks only at the row
			' state and always sends every column, not just the dirty ones.
			_productName.IsDirty = True
		End Set
	End Property

	Public Property RegisteredCompanyName() As String
		Get
			Return CType(_registeredCompanyName.CurrentValue, String)
		End Get
		Set(ByVal value As String)
			If _registeredCompanyName.CurrentValue <> value Then DataStateChanged(DataRowState.Modified, FIELD_REGISTEREDCOMPANYNAME)
			_registeredCompanyName.CurrentValue = value
			_registeredCompanyName.IsDirty = True
		End Set
	End Property

	Public Property RegisteredUserName() As String
		Get
			Return CType(_registeredUserName.CurrentValue, String)
		End Get
		Set(ByVal value As String)
			If _registeredUserName.CurrentValue <> value Then DataStateChanged(DataRowState.Modified, FIELD_REGISTEREDUSERNAME)
			_registeredUserName.CurrentValue = value
			_registeredUserName.IsDirty = True
		End Set
	End Property

	Public Property ProductDescription() As String
		Get
			Return CType(_productDescription.CurrentValue, String)
		End Get
		Set(ByVal value As String)
			If _productDescription.CurrentValue <> value Then DataStateChanged(DataRowState.Modified, FIELD_PRODUCTDESCRIPTION)
			_productDescription.CurrentValue = value
			_productDescription.IsDirty = True
		End Set
	End Property

	Public Property MinorVersion() As Integer
		Get
			Return CType(_minorVersion.CurrentValue, Integer)
		End Get
		Set(ByVal value As Integer)
			If _minorVersion.CurrentValue <> value Then DataStateChanged(DataRowState.Modified, FIELD_MINORVERSION)
			_minorVersion.CurrentValue = value
			_minorVersion.IsDirty = True
		End Set
	End Property

	Public Property MajorVersion() As Integer
		Get
			Return CType(_majorVersion.CurrentValue, Integer)
		End Get
		Set(ByVal value As Integer)
			If _majorVersion.CurrentValue <> value Then DataStateChanged(DataRowState.Modified, FIELD_MAJORVERSION)
			_majorVersion.CurrentValue = value
			_majorVersion.IsDirty = True
		End Set
	End Property

	Public Property BuildVersion() As Integer
		Get
			Return CType(_buildVersion.CurrentValue, Integer)
		End Get
		Set(ByVal value As Integer)
			If _buildVersion.CurrentValue <> value Then DataStateChanged(DataRowState.Modified, FIELD_BUILDVERSION)
			_buildVersion.CurrentValue = value
			_buildVersion.IsDirty = True
		End Set
	End Property

	Public Property DateLastUpdated() As Date
		Get
			Return CType(_dateLastUpdated.CurrentValue, Date)
		End Get
		Set(ByVal value As Date)
			' The default is Obtaza.CodeBase.MyDateTime.MinValue from SetDefaults. Assigning that
			' same value back therefore causes no state change, and ValidateField still treats it
			' as unset.
			If _dateLastUpdated.CurrentValue <> value Then DataStateChanged(DataRowState.Modified, FIELD_DATELASTUPDATED)
			_dateLastUpdated.CurrentValue = value
			_dateLastUpdated.IsDirty = True
		End Set
	End Property

	Public Property ErrorReporting() As Boolean
		Get
			Return CType(_errorReporting.CurrentValue, Boolean)
		End Get
		Set(ByVal value As Boolean)
			' Booleans start as False. Setting True on a freshly constructed object therefore
			' raises Modified for ErrorReporting.
			If _errorReporting.CurrentValue <> value Then DataStateChanged(DataRowState.Modified, FIELD_ERRORREPORTING)
			_errorReporting.CurrentValue = value
			_errorReporting.IsDirty = True
		End Set
	End Property

	Public Property SupportEmailAddress() As String
		Get
			Return CType(_supportEmailAddress.CurrentValue, String)
		End Get
		Set(ByVal value As String)
			If _supportEmailAddress.CurrentValue <> value Then DataStateChanged(DataRowState.Modified, FIELD_SUPPORTEMAILADDRESS)
			_supportEmailAddress.CurrentValue = value
			_supportEmailAddress.IsDirty = True
		End Set
	End Property

	Public Property IsOffline() As Boolean
		Get
			Return CType(_isOffline.CurrentValue, Boolean)
		End Get
		Set(ByVal value As Boolean)
			If _isOffline.CurrentValue <> value Then DataStateChanged(DataRowState.Modified, FIELD_ISOFFLINE)
			_isOffline.CurrentValue = value
			_isOffline.IsDirty = True
		End Set
	End Property

	Public Property Message() As String
		Get
			Return CType(_message.CurrentValue, String)
		End Get
		Set(ByVal value As String)
			If _message.CurrentValue <> value Then DataStateChanged(DataRowState.Modified, FIELD_MESSAGE)
			_message.CurrentValue = value
			_message.IsDirty = True
		End Set
	End Property

	Public Property InstanceCounter() As Integer
		Get
			Return CType(_instanceCounter.CurrentValue, Integer)
		End Get
		Set(ByVal value As Integer)
			' The setters work the same way for every column. Adding a column means adding a
			' constant, a DataField, a property, a Populate line, a registration, a default and a
			' parameter in each Init method.
			If _instanceCounter.CurrentValue <> value Then DataStateChanged(DataRowState.Modified, FIELD_INSTANCECOUNTER)
			_instanceCounter.CurrentValue = value
			_instanceCounter.IsDirty = True
		End Set
	End Property

	Public Property Notes() As String
		Get
			Return CType(_notes.CurrentValue, String)
		End Get
		Set(ByVal value As String)
			If _notes.CurrentValue <> value Then DataStateChanged(DataRowState.Modified, FIELD_NOTES)
			_notes.CurrentValue = value
			_notes.IsDirty = True
		End Set
	End Property

	''' <summary>
	''' Populate this object from the given SqlDataReader.
	''' </summary>
	''' <param name="reader">A SqlDataReader object to read from.</param>
	Protected Overrides Sub Populate(ByVal reader As System.Data.SqlClient.SqlDataReader)
		' Current and original values are both taken from the reader, so a freshly loaded field
		' holds no pending change. A DBNull column is skipped and keeps its earlier value, which
		' on a new object is the SetDefaults value (0, empty string, False or
		' MyDateTime.MinValue). Each non-null value is read twice from the reader.
		If Not IsDBNull(reader.Item(Me.FIELD_SYSTEMID)) Then _systemId.CurrentValue = reader.Item(Me.FIELD_SYSTEMID) : _systemId.OriginalValue = reader.Item(Me.FIELD_SYSTEMID)
		If Not IsDBNull(reader.Item(Me.FIELD_PRODUCTNAME)) Then _productName.CurrentValue = reader.Item(Me.FIELD_PRODUCTNAME) : _productName.OriginalValue = reader.Item(Me.FIELD_PRODUCTNAME)
		If Not IsDBNull(reader.Item(Me.FIELD_REGISTEREDCOMPANYNAME)) Then _registeredCompanyName.CurrentValue = reader.Item(Me.FIELD_REGISTEREDCOMPANYNAME) : _registeredCompanyName.OriginalValue = reader.Item(Me.FIELD_REGISTEREDCOMPANYNAME)
		If Not IsDBNull(reader.Item(Me.FIELD_REGISTEREDUSERNAME)) Then _registeredUserName.CurrentValue = reader.Item(Me.FIELD_REGISTEREDUSERNAME) : _registeredUserName.OriginalValue = reader.Item(Me.FIELD_REGISTEREDUSERNAME)
		If Not IsDBNull(reader.Item(Me.FIELD_PRODUCTDESCRIPTION)) Then _productDescription.CurrentValue = reader.Item(Me.FIELD_PRODUCTDESCRIPTION) : _productDescription.OriginalValue = reader.Item(Me.FIELD_PRODUCTDESCRIPTION)
		If Not IsDBNull(reader.Item(Me.FIELD_MINORVERSION)) Then _minorVersion.CurrentValue = reader.Item(Me.FIELD_MINORVERSION) : _minorVersion.OriginalValue = reader.Item(Me.FIELD_MINORVERSION)
		If Not IsDBNull(reader.Item(Me.FIELD_MAJORVERSION)) Then _majorVersion.CurrentValue = reader.Item(Me.FIELD_MAJORVERSION) : _majorVersion.OriginalValue = reader.Item(Me.FIELD_MAJORVERSION)
		If Not IsDBNull(reader.Item(Me.FIELD_BUILDVERSION)) Then _buildVersion.CurrentValue = reader.Item(Me.FIELD_BUILDVERSION) : _buildVersion.OriginalValue = reader.Item(Me.FIELD_BUILDVERSION)
		' A NULL DateLastUpdated leaves MyDateTime.MinValue in place, and that is the value
		' ValidateField rejects when the field is flagged not nullable.
		If Not IsDBNull(reader.Item(Me.FIELD_DATELASTUPDATED)) Then _dateLastUpdated.CurrentValue = reader.Item(Me.FIELD_DATELASTUPDATED) : _dateLastUpdated.OriginalValue = reader.Item(Me.FIELD_DATELASTUPDATED)
		If Not IsDBNull(reader.Item(Me.FIELD_ERRORREPORTING)) Then _errorReporting.CurrentValue = reader.Item(Me.FIELD_ERRORREPORTING) : _errorReporting.OriginalValue = reader.Item(Me.FIELD_ERRORREPORTING)
		If Not IsDBNull(reader.Item(Me.FIELD_SUPPORTEMAILADDRESS)) Then _supportEmailAddress.CurrentValue = reader.Item(Me.FIELD_SUPPORTEMAILADDRESS) : _supportEmailAddress.OriginalValue = reader.Item(Me.FIELD_SUPPORTEMAILADDRESS)
		If Not IsDBNull(reader.Item(Me.FIELD_ISOFFLINE)) Then _isOffline.CurrentValue = reader.Item(Me.FIELD_ISOFFLINE) : _isOffline.OriginalValue = reader.Item(Me.FIELD_ISOFFLINE)
		If Not IsDBNull(reader.Item(Me.FIELD_MESSAGE)) Then _message.CurrentValue = reader.Item(Me.FIELD_MESSAGE) : _message.OriginalValue = reader.Item(Me.FIELD_MESSAGE)
		If Not IsDBNull(reader.Item(Me.FIELD_INSTANCECOUNTER)) Then _instanceCounter.CurrentValue = reader.Item(Me.FIELD_INSTANCECOUNTER) : _instanceCounter.OriginalValue = reader.Item(Me.FIELD_INSTANCECOUNTER)
		If Not IsDBNull(reader.Item(Me.FIELD_NOTES)) Then _notes.CurrentValue = reader.Item(Me.FIELD_NOTES) : _notes.OriginalValue = reader.Item(Me.FIELD_NOTES)

		' The load is forced to Unchanged whatever state the object had before, so an Update call
		' straight after Populate does nothing.
		_dataRowState = DataRowState.Unchanged
	End Sub

	''' <summary>
	''' Update sends one stored procedure call chosen by _dataRowState. It runs on the shared
	''' connection and transaction held by _serverConnection, and it returns the row to Unchanged
	''' afterwards.
	''' </summary>
	Public Overrides Sub Update()
		' If the data is unchanged, there is nothing to do here.
		If _dataRowState = DataRowState.Unchanged Then Return

		Dim cmd As New System.Data.SqlClient.SqlCommand()
		' The active connection must be a SqlConnection, or the CType cast fails. It must also
		' already be open, because nothing here opens it.
		cmd.Connection = CType(_serverConnection.ActiveConnection, System.Data.SqlClient.SqlConnection)
		cmd.CommandType = CommandType.StoredProcedure
		' The command joins whatever transaction is currently active, so commit or rollback
		' belongs to the owner of _serverConnection and not to this method.
		cmd.Transaction = _serverConnection.ActiveTransaction

		If _dataRowState = DataRowState.Added Then
			' Validation runs before the command text and parameters are set. If ValidateField
			' throws, nothing is executed and _dataRowState keeps its value, so the caller can
			' correct the fields and call Update again.
			Me.ValidateField()
			cmd.CommandText = "sysinfo_Insert"
			InitAddParameters(cmd)
		ElseIf _dataRowState = DataRowState.Modified Then
			' Modified rows go through the same validation as inserts, so every registered field
			' is rechecked, not only the dirty ones.
			Me.ValidateField()
			cmd.CommandText = "sysinfo_Update"
			InitUpdateParameters(cmd)
		ElseIf _dataRowState = DataRowState.Deleted Then
			' Deletes skip ValidateField because only SystemId is sent. A row with empty required
			' strings can still be deleted.
			cmd.CommandText = "sysinfo_DeleteByDbKey"
			InitDeleteParameters(cmd)
		End If

		' If the procedure raises an error, the exception leaves the method before the next line
		' runs, so the object stays in its Added, Modified or Deleted state.
		cmd.ExecuteNonQuery()
		' After a successful execute the state resets to Unchanged, including after a delete. A
		' second Update call then does nothing. Original values are not refreshed from the current
		' values here.
		_dataRowState = DataRowState.Unchanged
	End Sub

	''' <summary>
	''' The method is overridable, so a derived class can intercept or skip the registration of a
	''' field. A field left out of _fields is never checked by ValidateField.
	''' </summary>
	Protected Overridable Sub OnAddingDataFieldToCollection(ByVal field As Obtaza.Data.Core.DataField)
		Me._fields.Add(field)
	End Sub

	''' <summary>
	''' This registers all fifteen DataField members in declaration order. It must run before
	''' SetDefaults and ValidateField, which both rely on the collection being complete.
	''' </summary>
	Protected Sub InitializeDataFieldCollection()
		Me.OnAddingDataFieldToCollection(Me._systemId)
		Me.OnAddingDataFieldToCollection(Me._productName)
		Me.OnAddingDataFieldToCollection(Me._registeredCompanyName)
		Me.OnAddingDataFieldToCollection(Me._registeredUserName)
		Me.OnAddingDataFieldToCollection(Me._productDescription)
		Me.OnAddingDataFieldToCollection(Me._minorVersion)
		Me.OnAddingDataFieldToCollection(Me._majorVersion)
		Me.OnAddingDataFieldToCollection(Me._buildVersion)
		Me.OnAddingDataFieldToCollection(Me._dateLastUpdated)
		Me.OnAddingDataFieldToCollection(Me._errorReporting)
		Me.OnAddingDataFieldToCollection(Me._supportEmailAddress)
		Me.OnAddingDataFieldToCollection(Me._isOffline)
		Me.OnAddingDataFieldToCollection(Me._message)
		Me.OnAddingDataFieldToCollection(Me._instanceCounter)
		Me.OnAddingDataFieldToCollection(Me._notes)
	End Sub

	''' <summary>
	''' ValidateField checks every field and collects every failure, then throws a single
	''' AvValidationException that lists them all, instead of stopping at the first problem. For
	''' example, an empty required string and an over-long Notes value produce two entries in one
	''' exception.
	''' </summary>
	Protected Overridable Sub ValidateField()
		Dim error_occured As Boolean = False
		Dim err As New System.Collections.Generic.List(Of Obtaza.Data.Core.AvDataException)

		For Each field As Obtaza.Data.Core.DataField In MyBase._fields
			' The required-value checks apply only to fields flagged not nullable. Integer and
			' Boolean fields get no required check even then.
			If Not field.Nullable Then
				If field.DataType Is GetType(String) Then
					' Record an error if the string is empty.
					If field.CurrentValue.ToString.Trim = String.Empty Then
						error_occured = True
						err.Add(New Obtaza.Data.Core.AvMissingDataException(field))
					End If
				ElseIf field.DataType Is GetType(Date) Then
					' A date still holding the MyDateTime.MinValue default counts as never set and
					' is reported as AvInvalidDataException, not as missing data.
					If field.CurrentValue = Obtaza.CodeBase.MyDateTime.MinValue Then
						error_occured = True
						err.Add(New Obtaza.Data.Core.AvInvalidDataException(field))
					End If
				End If
			End If
			' The length check applies to every string field, whether nullable or not, and uses
			' the untrimmed value. For example, a 31-character RegisteredUserName exceeds
			' MaxLength 30 and is recorded as AvDataOverflowException.
			If field.DataType Is GetType(String) Then
				If field.CurrentValue.ToString.Length > field.MaxLength Then
					error_occured = True
					err.Add(New Obtaza.Data.Core.AvDataOverflowException(field))
				End If
			End If
		Next

		If error_occured Then
			' The exception carries "Update" as the operation and the bracketed table name. It is
			' thrown for inserts as well, since Update calls this method for both the insert and
			' update paths.
			Throw New Obtaza.Data.Core.AvValidationException("Update", TABLE_NAME, err)
		End If
	End Sub

	''' <summary>
	''' Each default is written to both the current and original values, so a new object starts with
	''' no difference between them. The string MaxLength values set here match the VarChar sizes
	''' used in the parameter methods.
	''' </summary>
	Private Sub SetDefaults()
		_systemId.CurrentValue = 0
		_systemId.OriginalValue = _systemId.CurrentValue
		' SystemId is explicitly marked not nullable. The other fields keep whatever Nullable
		' value DataField gives them.
		_systemId.Nullable = False

		_productName.CurrentValue = String.Empty
		_productName.OriginalValue = _productName.CurrentValue
		' These MaxLength limits (50, 50, 30, 255, 50, 255, 50) match the VarChar sizes in
		' InitAddParameters and InitUpdateParameters. This lets ValidateField reject over-long
		' text before the command is built; a change to one must be matched in the other.
		_productName.MaxLength = 50

		_registeredCompanyName.CurrentValue = String.Empty
		_registeredCompanyName.OriginalValue = _registeredCompanyName.CurrentValue
		_registeredCompanyName.MaxLength = 50

		_registeredUserName.CurrentValue = String.Empty
		_registeredUserName.OriginalValue = _registeredUserName.CurrentValue
		_registeredUserName.MaxLength = 30

		_productDescription.CurrentValue = String.Empty
		_productDescription.OriginalValue = _productDescription.CurrentValue
		_productDescription.MaxLength = 255

		_minorVersion.CurrentValue = 0
		_minorVersion.OriginalValue = _minorVersion.CurrentValue

		_majorVersion.CurrentValue = 0
		_majorVersion.OriginalValue = _majorVersion.CurrentValue

		_buildVersion.CurrentValue = 0
		_buildVersion.OriginalValue = _buildVersion.CurrentValue

		' MyDateTime.MinValue is the "unset" marker that the Date branch in ValidateField tests
		' for.
		_dateLastUpdated.CurrentValue = Obtaza.CodeBase.MyDateTime.MinValue
		_dateLastUpdated.OriginalValue = _dateLastUpdated.CurrentValue

		_errorReporting.CurrentValue = False
		_errorReporting.OriginalValue = _errorReporting.CurrentValue

		_supportEmailAddress.CurrentValue = String.Empty
		_supportEmailAddress.OriginalValue = _supportEmailAddress.CurrentValue
		_supportEmailAddress.MaxLength = 50

		_isOffline.CurrentValue = False
		_isOffline.OriginalValue = _isOffline.CurrentValue

		_message.CurrentValue = String.Empty
		_message.OriginalValue = _message.CurrentValue
		_message.MaxLength = 255

		_instanceCounter.CurrentValue = 0
		_instanceCounter.OriginalValue = _instanceCounter.CurrentValue

		_notes.CurrentValue = String.Empty
		_notes.OriginalValue = _notes.CurrentValue
		_notes.MaxLength = 50

	End Sub

	''' <summary>
	''' The insert parameters send every column, including SystemId, plus a return-value slot. Each
	''' parameter is added by column name and then assigned through a lookup by that same name.
	''' </summary>
	Private Sub InitAddParameters(ByVal cmd As System.Data.SqlClient.SqlCommand)
		cmd.Parameters.Add(FIELD_SYSTEMID, SqlDbType.Int)
		cmd.Parameters.Item(FIELD_SYSTEMID).Value = _systemId.CurrentValue
		cmd.Parameters.Add(FIELD_PRODUCTNAME, SqlDbType.VarChar, 50)
		cmd.Parameters.Item(FIELD_PRODUCTNAME).Value = _productName.CurrentValue
		cmd.Parameters.Add(FIELD_REGISTEREDCOMPANYNAME, SqlDbType.VarChar, 50)
		cmd.Parameters.Item(FIELD_REGISTEREDCOMPANYNAME).Value = _registeredCompanyName.CurrentValue
		cmd.Parameters.Add(FIELD_REGISTEREDUSERNAME, SqlDbType.VarChar, 30)
		cmd.Parameters.Item(FIELD_REGISTEREDUSERNAME).Value = _registeredUserName.CurrentValue
		cmd.Parameters.Add(FIELD_PRODUCTDESCRIPTION, SqlDbType.VarChar, 255)
		cmd.Parameters.Item(FIELD_PRODUCTDESCRIPTION).Value = _productDescription.CurrentValue
		cmd.Parameters.Add(FIELD_MINORVERSION, SqlDbType.Int)
		cmd.Parameters.Item(FIELD_MINORVERSION).Value = _minorVersion.CurrentValue
		cmd.Parameters.Add(FIELD_MAJORVERSION, SqlDbType.Int)
		cmd.Parameters.Item(FIELD_MAJORVERSION).Value = _majorVersion.CurrentValue
		cmd.Parameters.Add(FIELD_BUILDVERSION, SqlDbType.Int)
		cmd.Parameters.Item(FIELD_BUILDVERSION).Value = _buildVersion.CurrentValue
		cmd.Parameters.Add(FIELD_DATELASTUPDATED, SqlDbType.DateTime)
		cmd.Parameters.Item(FIELD_DATELASTUPDATED).Value = _dateLastUpdated.CurrentValue
		cmd.Parameters.Add(FIELD_ERRORREPORTING, SqlDbType.Bit)
		cmd.Parameters.Item(FIELD_ERRORREPORTING).Value = _errorReporting.CurrentValue
		cmd.Parameters.Add(FIELD_SUPPORTEMAILADDRESS, SqlDbType.VarChar, 50)
		cmd.Parameters.Item(FIELD_SUPPORTEMAILADDRESS).Value = _supportEmailAddress.CurrentValue
		cmd.Parameters.Add(FIELD_ISOFFLINE, SqlDbType.Bit)
		cmd.Parameters.Item(FIELD_ISOFFLINE).Value = _isOffline.CurrentValue
		cmd.Parameters.Add(FIELD_MESSAGE, SqlDbType.VarChar, 255)
		cmd.Parameters.Item(FIELD_MESSAGE).Value = _message.CurrentValue
		cmd.Parameters.Add(FIELD_INSTANCECOUNTER, SqlDbType.Int)
		cmd.Parameters.Item(FIELD_INSTANCECOUNTER).Value = _instanceCounter.CurrentValue
		cmd.Parameters.Add(FIELD_NOTES, SqlDbType.VarChar, 50)
		cmd.Parameters.Item(FIELD_NOTES).Value = _notes.CurrentValue

		' The return-value parameter is attached only on insert. Update does not read it, so any
		' value the procedure returns stays in cmd.Parameters and is discarded with the command.
		cmd.Parameters.Add("ReturnValue", SqlDbType.Int)
		cmd.Parameters("ReturnValue").Direction = ParameterDirection.ReturnValue
	End Sub

	''' <summary>
	''' This takes the same full set of columns and types as the insert, minus the return value. The
	''' update procedure therefore receives every value, changed or not, keyed by SystemId.
	''' </summary>
	Private Sub InitUpdateParameters(ByVal cmd As System.Data.SqlClient.SqlCommand)
		cmd.Parameters.Add(FIELD_SYSTEMID, SqlDbType.Int)
		cmd.Parameters.Item(FIELD_SYSTEMID).Value = _systemId.CurrentValue
		cmd.Parameters.Add(FIELD_PRODUCTNAME, SqlDbType.VarChar, 50)
		cmd.Parameters.Item(FIELD_PRODUCTNAME).Value = _productName.CurrentValue
		cmd.Parameters.Add(FIELD_REGISTEREDCOMPANYNAME, SqlDbType.VarChar, 50)
		cmd.Parameters.Item(FIELD_REGISTEREDCOMPANYNAME).Value = _registeredCompanyName.CurrentValue
		cmd.Parameters.Add(FIELD_REGISTEREDUSERNAME, SqlDbType.VarChar, 30)
		cmd.Parameters.Item(FIELD_REGISTEREDUSERNAME).Value = _registeredUserName.CurrentValue
		cmd.Parameters.Add(FIELD_PRODUCTDESCRIPTION, SqlDbType.VarChar, 255)
		cmd.Parameters.Item(FIELD_PRODUCTDESCRIPTION).Value = _productDescription.CurrentValue
		cmd.Parameters.Add(FIELD_MINORVERSION, SqlDbType.Int)
		cmd.Parameters.Item(FIELD_MINORVERSION).Value = _minorVersion.CurrentValue
		cmd.Parameters.Add(FIELD_MAJORVERSION, SqlDbType.Int)
		cmd.Parameters.Item(FIELD_MAJORVERSION).Value = _majorVersion.CurrentValue
		cmd.Parameters.Add(FIELD_BUILDVERSION, SqlDbType.Int)
		cmd.Parameters.Item(FIELD_BUILDVERSION).Value = _buildVersion.CurrentValue
		cmd.Parameters.Add(FIELD_DATELASTUPDATED, SqlDbType.DateTime)
		cmd.Parameters.Item(FIELD_DATELASTUPDATED).Value = _dateLastUpdated.CurrentValue
		cmd.Parameters.Add(FIELD_ERRORREPORTING, SqlDbType.Bit)
		cmd.Parameters.Item(FIELD_ERRORREPORTING).Value = _errorReporting.CurrentValue
		cmd.Parameters.Add(FIELD_SUPPORTEMAILADDRESS, SqlDbType.VarChar, 50)
		cmd.Parameters.Item(FIELD_SUPPORTEMAILADDRESS).Value = _supportEmailAddress.CurrentValue
		cmd.Parameters.Add(FIELD_ISOFFLINE, SqlDbType.Bit)
		cmd.Parameters.Item(FIELD_ISOFFLINE).Value = _isOffline.CurrentValue
		cmd.Parameters.Add(FIELD_MESSAGE, SqlDbType.VarChar, 255)
		cmd.Parameters.Item(FIELD_MESSAGE).Value = _message.CurrentValue
		cmd.Parameters.Add(FIELD_INSTANCECOUNTER, SqlDbType.Int)
		cmd.Parameters.Item(FIELD_INSTANCECOUNTER).Value = _instanceCounter.CurrentValue
		cmd.Parameters.Add(FIELD_NOTES, SqlDbType.VarChar, 50)
		cmd.Parameters.Item(FIELD_NOTES).Value = _notes.CurrentValue

	End Sub

	''' <summary>
	''' Only SystemId is sent for a delete, taken from the current value rather than the original
	''' value. If the key was changed before the delete, the current key is the one sent.
	''' </summary>
	Private Sub InitDeleteParameters(ByVal cmd As System.Data.SqlClient.SqlCommand)
		cmd.Parameters.Add(FIELD_SYSTEMID, SqlDbType.Int)
		cmd.Parameters.Item(FIELD_SYSTEMID).Value = _systemId.CurrentValue
	End Sub

	#End Region

End Class

#End Region
