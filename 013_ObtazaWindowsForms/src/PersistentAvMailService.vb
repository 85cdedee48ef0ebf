''' <summary>
''' Maps one row of the AvMailService table, which holds mail-server settings and message templates,
''' to an object that tracks edits and writes them back through stored procedures. Each column lives
''' in a DataField with a current and an original value; the constructor registers every field in
''' _fields and then SetDefaults gives them starting values, length limits and nullability. Populate
''' loads a row from a SqlDataReader and marks the object Unchanged, the property setters report
''' Modified through DataStateChanged, and Update chooses insert, update or delete from the row
''' state. Insert and update run ValidateField first, which walks _fields against the limits
''' SetDefaults set, and every successful Update leaves the object Unchanged.
''' </summary>
Public Class PersistentAvMailService

	Inherits Obtaza.Data.Core.BaseDataObject

#Region " TABLE_NAME Constant "

	''' <summary>
	''' Bracketed table name; in this class it is only passed to the validation exception so the
	''' error names the table.
	''' </summary>
	Public Const TABLE_NAME As String = "[AvMailService]"

#End Region

#Region " FIELD Constants "

	''' <summary>
	''' Each constant serves three roles at once: column name read from the SqlDataReader in
	''' Populate, name of the DataField, and name of the SqlCommand parameter in the Init*Parameters
	''' methods, so renaming one changes all three.
	''' </summary>
	Public Const FIELD_MAILSERVICEID As String = "MailServiceID"
	Public Const FIELD_SERVICENAME As String = "ServiceName"
	Public Const FIELD_DOMAINNAME As String = "DomainName"
	Public Const FIELD_SERVERNAME As String = "ServerName"
	Public Const FIELD_USENETWORKCREDENTIAL As String = "UseNetworkCredential"
	Public Const FIELD_USERNAME As String = "UserName"
	Public Const FIELD_PASSWORD As String = "Password"
	Public Const FIELD_PORTNUMBER As String = "PortNumber"
	Public Const FIELD_DELIVERYMETHOD As String = "DeliveryMethod"
	Public Const FIELD_PICKUPLOCATION As String = "PickUpLocation"
	Public Const FIELD_SSLENABLED As String = "SSLEnabled"
	Public Const FIELD_ISENABLED As String = "IsEnabled"
	Public Const FIELD_FROMADDRESS As String = "FromAddress"
	''' <summary>
	''' The triple-s spelling is used as-is for the column, the field and the parameter, so it must
	''' stay identical everywhere it is used.
	''' </summary>
	Public Const FIELD_TOADDRESSS As String = "ToAddresss"
	Public Const FIELD_CCADDRESS As String = "CcAddress"
	Public Const FIELD_SUBJECTTEMPLATE As String = "SubjectTemplate"
	Public Const FIELD_BODYTEMPLATE As String = "BodyTemplate"
	Public Const FIELD_ISHTMLBODY As String = "IsHtmlBody"
	Public Const FIELD_LOGINNAME As String = "LoginName"
	Public Const FIELD_RECORDTIMESTAMP As String = "RecordTimeStamp"

#End Region

#Region " Data Members "

	''' <summary>
	''' One DataField per column, carrying its type and its current and original values;
	''' nullability, maximum length and the identity flag are applied afterwards in SetDefaults
	''' rather than here.
	''' </summary>
	Protected _mailServiceID As New Obtaza.Data.Core.DataField(FIELD_MAILSERVICEID, GetType(Int32), True)
	Protected _serviceName As New Obtaza.Data.Core.DataField(FIELD_SERVICENAME, GetType(String), False)
	Protected _domainName As New Obtaza.Data.Core.DataField(FIELD_DOMAINNAME, GetType(String), False)
	Protected _serverName As New Obtaza.Data.Core.DataField(FIELD_SERVERNAME, GetType(String), False)
	Protected _useNetworkCredential As New Obtaza.Data.Core.DataField(FIELD_USENETWORKCREDENTIAL, GetType(Boolean), False)
	Protected _userName As New Obtaza.Data.Core.DataField(FIELD_USERNAME, GetType(String), False)
	Protected _password As New Obtaza.Data.Core.DataField(FIELD_PASSWORD, GetType(String), False)
	Protected _portNumber As New Obtaza.Data.Core.DataField(FIELD_PORTNUMBER, GetType(Int32), False)
	Protected _deliveryMethod As New Obtaza.Data.Core.DataField(FIELD_DELIVERYMETHOD, GetType(Int32), False)
	Protected _pickUpLocation As New Obtaza.Data.Core.DataField(FIELD_PICKUPLOCATION, GetType(String), False)
	Protected _sSLEnabled As New Obtaza.Data.Core.DataField(FIELD_SSLENABLED, GetType(Boolean), False)
	Protected _isEnabled As New Obtaza.Data.Core.DataField(FIELD_ISENABLED, GetType(Boolean), False)
	Protected _fromAddress As New Obtaza.Data.Core.DataField(FIELD_FROMADDRESS, GetType(String), False)
	Protected _toAddresss As New Obtaza.Data.Core.DataField(FIELD_TOADDRESSS, GetType(String), False)
	Protected _ccAddress As New Obtaza.Data.Core.DataField(FIELD_CCADDRESS, GetType(String), False)
	Protected _subjectTemplate As New Obtaza.Data.Core.DataField(FIELD_SUBJECTTEMPLATE, GetType(String), False)
	Protected _bodyTemplate As New Obtaza.Data.Core.DataField(FIELD_BODYTEMPLATE, GetType(String), False)
	Protected _isHtmlBody As New Obtaza.Data.Core.DataField(FIELD_ISHTMLBODY, GetType(Boolean), False)
	Protected _loginName As New Obtaza.Data.Core.DataField(FIELD_LOGINNAME, GetType(String), False)
	Protected _recordTimeStamp As New Obtaza.Data.Core.DataField(FIELD_RECORDTIMESTAMP, GetType(DateTime), False)

#End Region

#Region " Constructors "

	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Standard constructor.
	''' </summary>
	''' -----------------------------------------------------------------------------
	Public Sub New()

		' The base constructor runs first, then the fields are registered in _fields before
		' SetDefaults fills them, so ValidateField sees all twenty fields with their limits in
		' place.
		MyBase.New()
		InitializeDataFieldCollection()
		SetDefaults()

	End Sub

#End Region

#Region " Public Properties "

	Public Property [MailServiceID]() As Int32
		Get
			Return CType(_mailServiceID.CurrentValue, Int32)
		End Get
		Set(ByVal Value As Int32)
			' Every setter follows this pattern: the row is reported as Modified only when the new
			' value differs from the current one, but IsDirty is set on each assignment, even when
			' the value is unchanged.
			If _mailServiceID.CurrentValue <> Value Then
				DataStateChanged(DataRowState.Modified, FIELD_MAILSERVICEID)
			End If
			_mailServiceID.CurrentValue = Value
			_mailServiceID.IsDirty = True
		End Set
	End Property

	Public Property [ServiceName]() As String
		Get
			Return CType(_serviceName.CurrentValue, String)
		End Get
		Set(ByVal Value As String)
			If _serviceName.CurrentValue <> Value Then
				DataStateChanged(DataRowState.Modified, FIELD_SERVICENAME)
			End If
			_serviceName.CurrentValue = Value
			_serviceName.IsDirty = True
		End Set
	End Property

	Public Property [DomainName]() As String
		Get
			Return CType(_domainName.CurrentValue, String)
		End Get
		Set(ByVal Value As String)
			If _domainName.CurrentValue <> Value Then
				DataStateChanged(DataRowState.Modified, FIELD_DOMAINNAME)
			End If
			_domainName.CurrentValue = Value
			_domainName.IsDirty = True
		End Set
	End Property

	Public Property [ServerName]() As String
		Get
			Return CType(_serverName.CurrentValue, String)
		End Get
		Set(ByVal Value As String)
			If _serverName.CurrentValue <> Value Then
				DataStateChanged(DataRowState.Modified, FIELD_SERVERNAME)
			End If
			_serverName.CurrentValue = Value
			_serverName.IsDirty = True
		End Set
	End Property

	Public Property [UseNetworkCredential]() As Boolean
		Get
			Return CType(_useNetworkCredential.CurrentValue, Boolean)
		End Get
		Set(ByVal Value As Boolean)
			If _useNetworkCredential.CurrentValue <> Value Then
				DataStateChanged(DataRowState.Modified, FIELD_USENETWORKCREDENTIAL)
			End If
			_useNetworkCredential.CurrentValue = Value
			_useNetworkCredential.IsDirty = True
		End Set
	End Property

	Public Property [UserName]() As String
		Get
			Return CType(_userName.CurrentValue, String)
		End Get
		Set(ByVal Value As String)
			If _userName.CurrentValue <> Value Then
				DataStateChanged(DataRowState.Modified, FIELD_USERNAME)
			End If
			_userName.CurrentValue = Value
			_userName.IsDirty = True
		End Set
	End Property

	Public Property [Password]() As String
		Get
			Return CType(_password.CurrentValue, String)
		End Get
		Set(ByVal Value As String)
			If _password.CurrentValue <> Value Then
				DataStateChanged(DataRowState.Modified, FIELD_PASSWORD)
			End If
			_password.CurrentValue = Value
			_password.IsDirty = True
		End Set
	End Property

	Public Property [PortNumber]() As Int32
		Get
			Return CType(_portNumber.CurrentValue, Int32)
		End Get
		Set(ByVal Value As Int32)
			If _portNumber.CurrentValue <> Value Then
				DataStateChanged(DataRowState.Modified, FIELD_PORTNUMBER)
			End If
			_portNumber.CurrentValue = Value
			_portNumber.IsDirty = True
		End Set
	End Property

	Public Property [DeliveryMethod]() As Int32
		Get
			Return CType(_deliveryMethod.CurrentValue, Int32)
		End Get
		Set(ByVal Value As Int32)
			If _deliveryMethod.CurrentValue <> Value Then
				DataStateChanged(DataRowState.Modified, FIELD_DELIVERYMETHOD)
			End If
			_deliveryMethod.CurrentValue = Value
			_deliveryMethod.IsDirty = True
		End Set
	End Property

	Public Property [PickUpLocation]() As String
		Get
			Return CType(_pickUpLocation.CurrentValue, String)
		End Get
		Set(ByVal Value As String)
			If _pickUpLocation.CurrentValue <> Value Then
				DataStateChanged(DataRowState.Modified, FIELD_PICKUPLOCATION)
			End If
			_pickUpLocation.CurrentValue = Value
			_pickUpLocation.IsDirty = True
		End Set
	End Property

	Public Property [SSLEnabled]() As Boolean
		Get
			Return CType(_sSLEnabled.CurrentValue, Boolean)
		End Get
		Set(ByVal Value As Boolean)
			If _sSLEnabled.CurrentValue <> Value Then
				DataStateChanged(DataRowState.Modified, FIELD_SSLENABLED)
			End If
			_sSLEnabled.CurrentValue = Value
			_sSLEnabled.IsDirty = True
		End Set
	End Property

	Public Property [IsEnabled]() As Boolean
		Get
			Return CType(_isEnabled.CurrentValue, Boolean)
		End Get
		Set(ByVal Value As Boolean)
			If _isEnabled.CurrentValue <> Value Then
				DataStateChanged(DataRowState.Modified, FIELD_ISENABLED)
			End If
			_isEnabled.CurrentValue = Value
			_isEnabled.IsDirty = True
		End Set
	End Property

	Public Property [FromAddress]() As String
		Get
			Return CType(_fromAddress.CurrentValue, String)
		End Get
		Set(ByVal Value As String)
			If _fromAddress.CurrentValue <> Value Then
				DataStateChanged(DataRowState.Modified, FIELD_FROMADDRESS)
			End If
			_fromAddress.CurrentValue = Value
			_fromAddress.IsDirty = True
		End Set
	End Property

	Public Property [ToAddresss]() As String
		Get
			Return CType(_toAddresss.CurrentValue, String)
		End Get
		Set(ByVal Value As String)
			If _toAddresss.CurrentValue <> Value Then
				DataStateChanged(DataRowState.Modified, FIELD_TOADDRESSS)
			End If
			_toAddresss.CurrentValue = Value
			_toAddresss.IsDirty = True
		End Set
	End Property

	Public Property [CcAddress]() As String
		Get
			Return CType(_ccAddress.CurrentValue, String)
		End Get
		Set(ByVal Value As String)
			If _ccAddress.CurrentValue <> Value Then
				DataStateChanged(DataRowState.Modified, FIELD_CCADDRESS)
			End If
			_ccAddress.CurrentValue = Value
			_ccAddress.IsDirty = True
		End Set
	End Property

	Public Property [SubjectTemplate]() As String
		Get
			Return CType(_subjectTemplate.CurrentValue, String)
		End Get
		Set(ByVal Value As String)
			If _subjectTemplate.CurrentValue <> Value Then
				DataStateChanged(DataRowState.Modified, FIELD_SUBJECTTEMPLATE)
			End If
			_subjectTemplate.CurrentValue = Value
			_subjectTemplate.IsDirty = True
		End Set
	End Property

	Public Property [BodyTemplate]() As String
		Get
			Return CType(_bodyTemplate.CurrentValue, String)
		End Get
		Set(ByVal Value As String)
			If _bodyTemplate.CurrentValue <> Value Then
				DataStateChanged(DataRowState.Modified, FIELD_BODYTEMPLATE)
			End If
			_bodyTemplate.CurrentValue = Value
			_bodyTemplate.IsDirty = True
		End Set
	End Property

	Public Property [IsHtmlBody]() As Boolean
		Get
			Return CType(_isHtmlBody.CurrentValue, Boolean)
		End Get
		Set(ByVal Value As Boolean)
			If _isHtmlBody.CurrentValue <> Value Then
				DataStateChanged(DataRowState.Modified, FIELD_ISHTMLBODY)
			End If
			_isHtmlBody.CurrentValue = Value
			_isHtmlBody.IsDirty = True
		End Set
	End Property

	Public Property [LoginName]() As String
		Get
			Return CType(_loginName.CurrentValue, String)
		End Get
		Set(ByVal Value As String)
			If _loginName.CurrentValue <> Value Then
				DataStateChanged(DataRowState.Modified, FIELD_LOGINNAME)
			End If
			_loginName.CurrentValue = Value
			_loginName.IsDirty = True
		End Set
	End Property

	Public Property [RecordTimeStamp]() As DateTime
		Get
			Return CType(_recordTimeStamp.CurrentValue, DateTime)
		End Get
		Set(ByVal Value As DateTime)
			If _recordTimeStamp.CurrentValue <> Value Then
				DataStateChanged(DataRowState.Modified, FIELD_RECORDTIMESTAMP)
			End If
			_recordTimeStamp.CurrentValue = Value
			_recordTimeStamp.IsDirty = True
		End Set
	End Property

#End Region

#Region " Public Methods "

	''' <summary>
	''' Copies one reader row into the fields; the reader must already be positioned on a row and
	''' contain every column named by the FIELD constants, or the indexer lookup fails.
	''' </summary>
	Protected Overrides Sub Populate(ByVal reader As SqlClient.SqlDataReader)

		' A DBNull column is skipped, so that field keeps whatever value it already had (the
		' SetDefaults value on a fresh object), and both CurrentValue and OriginalValue are left
		' as they were.
		If Not IsDBNull(reader(FIELD_MAILSERVICEID)) Then
			_mailServiceID.CurrentValue = reader(FIELD_MAILSERVICEID)
			_mailServiceID.OriginalValue = reader(FIELD_MAILSERVICEID)
		End If

		If Not IsDBNull(reader(FIELD_SERVICENAME)) Then
			_serviceName.CurrentValue = reader(FIELD_SERVICENAME)
			_serviceName.OriginalValue = reader(FIELD_SERVICENAME)
		End If

		If Not IsDBNull(reader(FIELD_DOMAINNAME)) Then
			_domainName.CurrentValue = reader(FIELD_DOMAINNAME)
			_domainName.OriginalValue = reader(FIELD_DOMAINNAME)
		End If

		If Not IsDBNull(reader(FIELD_SERVERNAME)) Then
			_serverName.CurrentValue = reader(FIELD_SERVERNAME)
			_serverName.OriginalValue = reader(FIELD_SERVERNAME)
		End If

		If Not IsDBNull(reader(FIELD_USENETWORKCREDENTIAL)) Then
			_useNetworkCredential.CurrentValue = reader(FIELD_USENETWORKCREDENTIAL)
			_useNetworkCredential.OriginalValue = reader(FIELD_USENETWORKCREDENTIAL)
		End If

		If Not IsDBNull(reader(FIELD_USERNAME)) Then
			_userName.CurrentValue = reader(FIELD_USERNAME)
			_userName.OriginalValue = reader(FIELD_USERNAME)
		End If

		If Not IsDBNull(reader(FIELD_PASSWORD)) Then
			_password.CurrentValue = reader(FIELD_PASSWORD)
			_password.OriginalValue = reader(FIELD_PASSWORD)
		End If

		If Not IsDBNull(reader(FIELD_PORTNUMBER)) Then
			_portNumber.CurrentValue = reader(FIELD_PORTNUMBER)
			_portNumber.OriginalValue = reader(FIELD_PORTNUMBER)
		End If

		If Not IsDBNull(reader(FIELD_DELIVERYMETHOD)) Then
			_deliveryMethod.CurrentValue = reader(FIELD_DELIVERYMETHOD)
			_deliveryMethod.OriginalValue = reader(FIELD_DELIVERYMETHOD)
		End If

		If Not IsDBNull(reader(FIELD_PICKUPLOCATION)) Then
			_pickUpLocation.CurrentValue = reader(FIELD_PICKUPLOCATION)
			_pickUpLocation.OriginalValue = reader(FIELD_PICKUPLOCATION)
		End If

		If Not IsDBNull(reader(FIELD_SSLENABLED)) Then
			_sSLEnabled.CurrentValue = reader(FIELD_SSLENABLED)
			_sSLEnabled.OriginalValue = reader(FIELD_SSLENABLED)
		End If

		If Not IsDBNull(reader(FIELD_ISENABLED)) Then
			_isEnabled.CurrentValue = reader(FIELD_ISENABLED)
			_isEnabled.OriginalValue = reader(FIELD_ISENABLED)
		End If

		If Not IsDBNull(reader(FIELD_FROMADDRESS)) Then
			_fromAddress.CurrentValue = reader(FIELD_FROMADDRESS)
			_fromAddress.OriginalValue = reader(FIELD_FROMADDRESS)
		End If

		If Not IsDBNull(reader(FIELD_TOADDRESSS)) Then
			_toAddresss.CurrentValue = reader(FIELD_TOADDRESSS)
			_toAddresss.OriginalValue = reader(FIELD_TOADDRESSS)
		End If

		If Not IsDBNull(reader(FIELD_CCADDRESS)) Then
			_ccAddress.CurrentValue = reader(FIELD_CCADDRESS)
			_ccAddress.OriginalValue = reader(FIELD_CCADDRESS)
		End If

		If Not IsDBNull(reader(FIELD_SUBJECTTEMPLATE)) Then
			_subjectTemplate.CurrentValue = reader(FIELD_SUBJECTTEMPLATE)
			_subjectTemplate.OriginalValue = reader(FIELD_SUBJECTTEMPLATE)
		End If

		If Not IsDBNull(reader(FIELD_BODYTEMPLATE)) Then
			_bodyTemplate.CurrentValue = reader(FIELD_BODYTEMPLATE)
			_bodyTemplate.OriginalValue = reader(FIELD_BODYTEMPLATE)
		End If

		If Not IsDBNull(reader(FIELD_ISHTMLBODY)) Then
			_isHtmlBody.CurrentValue = reader(FIELD_ISHTMLBODY)
			_isHtmlBody.OriginalValue = reader(FIELD_ISHTMLBODY)
		End If

		If Not IsDBNull(reader(FIELD_LOGINNAME)) Then
			_loginName.CurrentValue = reader(FIELD_LOGINNAME)
			_loginName.OriginalValue = reader(FIELD_LOGINNAME)
		End If

		If Not IsDBNull(reader(FIELD_RECORDTIMESTAMP)) Then
			_recordTimeStamp.CurrentValue = reader(FIELD_RECORDTIMESTAMP)
			_recordTimeStamp.OriginalValue = reader(FIELD_RECORDTIMESTAMP)
		End If

		' Set directly rather than through DataStateChanged, so a freshly loaded object is
		' Unchanged and a following Update returns at once until a setter changes a value.
		_dataRowState = DataRowState.Unchanged

	End Sub

	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Updates the row in server based on the current data row state.
	''' </summary>
	''' <remarks>
	'''		Stored procedure names are of the form [TableNameSuffix]_[DataRowState].  For
	'''		instance, a delete on the AvMailService table is "avmailservice_DeleteByDbKey".
	'''		This form was chosen so that all of the stored procedures for a table will be
	'''		grouped together, when sorted alphabetically in a list based query tool like
	'''		SQL Query Analyzer.
	'''</remarks>
	''' -----------------------------------------------------------------------------
	Public Overrides Sub Update()

		'Make sure this object is in a state that it can actually update the database.
		If _dataRowState = DataRowState.Unchanged Then Exit Sub

		'Initialize a command that will be executed on the server.
		Dim command As New SqlClient.SqlCommand
		' Connection and transaction come from the shared server connection, so the statement
		' joins whatever transaction is active there.
		command.Connection = _serverConnection.ActiveConnection
		command.CommandType = CommandType.StoredProcedure
		command.Transaction = _serverConnection.ActiveTransaction

		' Added and Modified both validate before any parameters are built; if ValidateField
		' throws, nothing is sent to the server and the row state is kept, so the caller can
		' correct the values and call Update again.
		If _dataRowState = DataRowState.Added Then
			'Check to see if there is data that violates the field properties.
			ValidateField()
			' Insert omits MailServiceID, which SetDefaults marks as an identity, and instead gets
			' the new key back through the ReturnValue parameter.
			command.CommandText = "avmailservice_Insert"
			InitAddParameters(command)
		ElseIf _dataRowState = DataRowState.Modified Then
			'Check to see if there is data that violates the field properties.
			ValidateField()
			command.CommandText = "avmailservice_Update"
			InitUpdateParameters(command)
		ElseIf _dataRowState = DataRowState.Deleted Then
			' Delete skips validation because only the key is sent; a row whose other fields are
			' blank or too long can still be deleted.
			command.CommandText = "avmailservice_DeleteByDbKey"
			InitDeleteParameters(command)
		End If

		'Perform the action requested on the server.
		command.ExecuteNonQuery()

		' Only the insert path reads the return value; for example, if the procedure returns 42,
		' MailServiceID becomes 42 and its original value matches it, so later Modified and
		' Deleted calls target that row.
		If _dataRowState = DataRowState.Added Then
			_mailServiceID.CurrentValue = command.Parameters("ReturnValue").Value
			_mailServiceID.OriginalValue = _mailServiceID.CurrentValue
		End If

		'Set the state of this object to indicate it is now in 
		'a state that reflects the data as it is stored in the database.
		_dataRowState = DataRowState.Unchanged

	End Sub

#End Region

#Region " Protected Methods "

	''' <summary>
	''' Derived classes that wish to add fields to the
	''' data field collection should override this method.
	''' </summary>
	''' <param name="field">Data field that has been added to the collection.</param>
	Protected Overridable Sub OnAddingDataFieldToCollection(ByVal field As Obtaza.Data.Core.DataField)
		' The base hook adds the field to _fields; an override that does not call MyBase leaves
		' that field out of ValidateField. It runs from this class's constructor, before a derived
		' class's own field initializers have run.
		_fields.Add(field)
	End Sub

	''' <summary>
	''' Registers all twenty fields through the overridable hook; the order here is the order
	''' ValidateField reports problems in.
	''' </summary>
	Protected Sub InitializeDataFieldCollection()
		OnAddingDataFieldToCollection(_mailServiceID)
		OnAddingDataFieldToCollection(_serviceName)
		OnAddingDataFieldToCollection(_domainName)
		OnAddingDataFieldToCollection(_serverName)
		OnAddingDataFieldToCollection(_useNetworkCredential)
		OnAddingDataFieldToCollection(_userName)
		OnAddingDataFieldToCollection(_password)
		OnAddingDataFieldToCollection(_portNumber)
		OnAddingDataFieldToCollection(_deliveryMethod)
		OnAddingDataFieldToCollection(_pickUpLocation)
		OnAddingDataFieldToCollection(_sSLEnabled)
		OnAddingDataFieldToCollection(_isEnabled)
		OnAddingDataFieldToCollection(_fromAddress)
		OnAddingDataFieldToCollection(_toAddresss)
		OnAddingDataFieldToCollection(_ccAddress)
		OnAddingDataFieldToCollection(_subjectTemplate)
		OnAddingDataFieldToCollection(_bodyTemplate)
		OnAddingDataFieldToCollection(_isHtmlBody)
		OnAddingDataFieldToCollection(_loginName)
		OnAddingDataFieldToCollection(_recordTimeStamp)
	End Sub

	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Validates the fields before attempting to update the database.
	''' </summary>
	''' -----------------------------------------------------------------------------
	Protected Overridable Sub ValidateField()

		' Errors are collected rather than thrown one by one, so a single exception reports every
		' failing field.
		Dim found As Boolean = False
		Dim list As New List(Of Obtaza.Data.Core.AvDataException)

		For Each field As Obtaza.Data.Core.DataField In _fields
			If Not field.Nullable Then
				' A non-nullable string counts as missing when it is empty after trimming; for
				' example, a ServiceName of three spaces trims to an empty string and adds an
				' AvMissingDataException.
				If field.DataType Is GetType(String) Then
					If field.CurrentValue.ToString().Trim = String.Empty Then
						found = True
						'Do not exit the For loop, continue checking for exceptions
						list.Add(New Obtaza.Data.Core.AvMissingDataException(field))
					End If
				ElseIf field.DataType Is GetType(Date) Then
					' A non-nullable date is rejected when it holds the minimum DateTime;
					' RecordTimeStamp starts as DateTime.Now in SetDefaults, so it only fails if
					' it is explicitly set to that minimum.
					If Obtaza.CodeBase.MyDateTime.IsMinValue(CDate(field.CurrentValue)) Then
						found = True
						list.Add(New Obtaza.Data.Core.AvInvalidDataException(field))
					End If
				End If
			End If
			' The length check runs for every string, nullable or not; a MaxLength of -1 skips it.
			' For example, a 51-character ServerName against its limit of 50 adds an
			' AvDataOverflowException.
			If field.DataType Is GetType(String) Then
				If (field.CurrentValue.ToString().Length > field.MaxLength And field.MaxLength <> -1) Then
					found = True
					list.Add(New Obtaza.Data.Core.AvDataOverflowException(field))
				End If
			End If
		Next

		' Thrown once after the loop with the whole list, labelled with the Update operation and
		' the table name.
		If found Then
			Throw New Obtaza.Data.Core.AvValidationException("Update", TABLE_NAME, list)
		End If

	End Sub

#End Region

#Region " Private Methods "

	''' <summary>
	''' Sets starting values, nullability and length limits; the lengths match the VarChar sizes
	''' used in InitAddParameters and InitUpdateParameters, so change both together.
	''' </summary>
	Private Sub SetDefaults()

		' OriginalValue is copied from CurrentValue for each field, so a new object starts with no
		' difference between the two.
		_mailServiceID.CurrentValue = 0
		_mailServiceID.OriginalValue = _mailServiceID.CurrentValue
		' Only fields given Nullable = False here are checked for blank strings or minimum dates
		' in ValidateField; among strings that means ServiceName and ServerName.
		_mailServiceID.Nullable = False
		_mailServiceID.IsIdentity = True

		_serviceName.CurrentValue = String.Empty
		_serviceName.OriginalValue = _serviceName.CurrentValue
		_serviceName.Nullable = False
		_serviceName.MaxLength = 50

		_domainName.CurrentValue = String.Empty
		_domainName.OriginalValue = _domainName.CurrentValue
		_domainName.MaxLength = 50

		_serverName.CurrentValue = String.Empty
		_serverName.OriginalValue = _serverName.CurrentValue
		_serverName.Nullable = False
		_serverName.MaxLength = 50

		_useNetworkCredential.CurrentValue = False
		_useNetworkCredential.OriginalValue = _useNetworkCredential.CurrentValue
		_useNetworkCredential.Nullable = False

		_userName.CurrentValue = String.Empty
		_userName.OriginalValue = _userName.CurrentValue
		_userName.MaxLength = 30

		_password.CurrentValue = String.Empty
		_password.OriginalValue = _password.CurrentValue
		_password.MaxLength = 100

		_portNumber.CurrentValue = 0
		_portNumber.OriginalValue = _portNumber.CurrentValue
		_portNumber.Nullable = False

		_deliveryMethod.CurrentValue = 0
		_deliveryMethod.OriginalValue = _deliveryMethod.CurrentValue
		_deliveryMethod.Nullable = False

		_pickUpLocation.CurrentValue = String.Empty
		_pickUpLocation.OriginalValue = _pickUpLocation.CurrentValue
		_pickUpLocation.MaxLength = 200

		_sSLEnabled.CurrentValue = False
		_sSLEnabled.OriginalValue = _sSLEnabled.CurrentValue
		_sSLEnabled.Nullable = False

		_isEnabled.CurrentValue = False
		_isEnabled.OriginalValue = _isEnabled.CurrentValue
		_isEnabled.Nullable = False

		_fromAddress.CurrentValue = String.Empty
		_fromAddress.OriginalValue = _fromAddress.CurrentValue
		_fromAddress.MaxLength = 300

		_toAddresss.CurrentValue = String.Empty
		_toAddresss.OriginalValue = _toAddresss.CurrentValue
		_toAddresss.MaxLength = 300

		_ccAddress.CurrentValue = String.Empty
		_ccAddress.OriginalValue = _ccAddress.CurrentValue
		_ccAddress.MaxLength = 300

		_subjectTemplate.CurrentValue = String.Empty
		_subjectTemplate.OriginalValue = _subjectTemplate.CurrentValue
		_subjectTemplate.MaxLength = 200

		' BodyTemplate gets no MaxLength here, and its parameter is sent as VarChar without a
		' size.
		_bodyTemplate.CurrentValue = String.Empty
		_bodyTemplate.OriginalValue = _bodyTemplate.CurrentValue

		_isHtmlBody.CurrentValue = False
		_isHtmlBody.OriginalValue = _isHtmlBody.CurrentValue

		_loginName.CurrentValue = String.Empty
		_loginName.OriginalValue = _loginName.CurrentValue
		_loginName.MaxLength = 30

		' The default timestamp is taken when the object is constructed, so ValidateField does not
		' reject a new object for a missing date.
		_recordTimeStamp.CurrentValue = DateTime.Now
		_recordTimeStamp.OriginalValue = _recordTimeStamp.CurrentValue
		_recordTimeStamp.Nullable = False

	End Sub

	''' <summary>
	''' Builds the insert parameters from the current values of every field except MailServiceID.
	''' </summary>
	Private Sub InitAddParameters(ByVal cmd As SqlClient.SqlCommand)

		cmd.Parameters.Add(FIELD_SERVICENAME, SqlDbType.VarChar, 50)
		cmd.Parameters(FIELD_SERVICENAME).Value = _serviceName.CurrentValue

		cmd.Parameters.Add(FIELD_DOMAINNAME, SqlDbType.VarChar, 50)
		cmd.Parameters(FIELD_DOMAINNAME).Value = _domainName.CurrentValue

		cmd.Parameters.Add(FIELD_SERVERNAME, SqlDbType.VarChar, 50)
		cmd.Parameters(FIELD_SERVERNAME).Value = _serverName.CurrentValue

		cmd.Parameters.Add(FIELD_USENETWORKCREDENTIAL, SqlDbType.Bit)
		cmd.Parameters(FIELD_USENETWORKCREDENTIAL).Value = _useNetworkCredential.CurrentValue

		cmd.Parameters.Add(FIELD_USERNAME, SqlDbType.VarChar, 30)
		cmd.Parameters(FIELD_USERNAME).Value = _userName.CurrentValue

		cmd.Parameters.Add(FIELD_PASSWORD, SqlDbType.VarChar, 100)
		cmd.Parameters(FIELD_PASSWORD).Value = _password.CurrentValue

		cmd.Parameters.Add(FIELD_PORTNUMBER, SqlDbType.Int)
		cmd.Parameters(FIELD_PORTNUMBER).Value = _portNumber.CurrentValue

		cmd.Parameters.Add(FIELD_DELIVERYMETHOD, SqlDbType.Int)
		cmd.Parameters(FIELD_DELIVERYMETHOD).Value = _deliveryMethod.CurrentValue

		cmd.Parameters.Add(FIELD_PICKUPLOCATION, SqlDbType.VarChar, 200)
		cmd.Parameters(FIELD_PICKUPLOCATION).Value = _pickUpLocation.CurrentValue

		cmd.Parameters.Add(FIELD_SSLENABLED, SqlDbType.Bit)
		cmd.Parameters(FIELD_SSLENABLED).Value = _sSLEnabled.CurrentValue

		cmd.Parameters.Add(FIELD_ISENABLED, SqlDbType.Bit)
		cmd.Parameters(FIELD_ISENABLED).Value = _isEnabled.CurrentValue

		cmd.Parameters.Add(FIELD_FROMADDRESS, SqlDbType.VarChar, 300)
		cmd.Parameters(FIELD_FROMADDRESS).Value = _fromAddress.CurrentValue

		cmd.Parameters.Add(FIELD_TOADDRESSS, SqlDbType.VarChar, 300)
		cmd.Parameters(FIELD_TOADDRESSS).Value = _toAddresss.CurrentValue

		cmd.Parameters.Add(FIELD_CCADDRESS, SqlDbType.VarChar, 300)
		cmd.Parameters(FIELD_CCADDRESS).Value = _ccAddress.CurrentValue

		cmd.Parameters.Add(FIELD_SUBJECTTEMPLATE, SqlDbType.VarChar, 200)
		cmd.Parameters(FIELD_SUBJECTTEMPLATE).Value = _subjectTemplate.CurrentValue

		cmd.Parameters.Add(FIELD_BODYTEMPLATE, SqlDbType.VarChar)
		cmd.Parameters(FIELD_BODYTEMPLATE).Value = _bodyTemplate.CurrentValue

		cmd.Parameters.Add(FIELD_ISHTMLBODY, SqlDbType.Bit)
		cmd.Parameters(FIELD_ISHTMLBODY).Value = _isHtmlBody.CurrentValue

		cmd.Parameters.Add(FIELD_LOGINNAME, SqlDbType.VarChar, 30)
		cmd.Parameters(FIELD_LOGINNAME).Value = _loginName.CurrentValue

		' The insert sends the time of the call, not the field's CurrentValue, as the record
		' timestamp.
		cmd.Parameters.Add(FIELD_RECORDTIMESTAMP, SqlDbType.DateTime)
		cmd.Parameters(FIELD_RECORDTIMESTAMP).Value = DateTime.Now

		' Declared with ReturnValue direction, so after ExecuteNonQuery it holds the stored
		' procedure's RETURN value, which Update reads as the new MailServiceID.
		cmd.Parameters.Add("ReturnValue", SqlDbType.Int)
		cmd.Parameters("ReturnValue").Direction = ParameterDirection.ReturnValue

	End Sub

	''' <summary>
	''' Same parameters as the insert, plus MailServiceID to locate the row; no record timestamp and
	''' no return value are sent.
	''' </summary>
	Private Sub InitUpdateParameters(ByVal cmd As SqlClient.SqlCommand)

		cmd.Parameters.Add(FIELD_MAILSERVICEID, SqlDbType.Int)
		cmd.Parameters(FIELD_MAILSERVICEID).Value = _mailServiceID.CurrentValue

		cmd.Parameters.Add(FIELD_SERVICENAME, SqlDbType.VarChar, 50)
		cmd.Parameters(FIELD_SERVICENAME).Value = _serviceName.CurrentValue

		cmd.Parameters.Add(FIELD_DOMAINNAME, SqlDbType.VarChar, 50)
		cmd.Parameters(FIELD_DOMAINNAME).Value = _domainName.CurrentValue

		cmd.Parameters.Add(FIELD_SERVERNAME, SqlDbType.VarChar, 50)
		cmd.Parameters(FIELD_SERVERNAME).Value = _serverName.CurrentValue

		cmd.Parameters.Add(FIELD_USENETWORKCREDENTIAL, SqlDbType.Bit)
		cmd.Parameters(FIELD_USENETWORKCREDENTIAL).Value = _useNetworkCredential.CurrentValue

		cmd.Parameters.Add(FIELD_USERNAME, SqlDbType.VarChar, 30)
		cmd.Parameters(FIELD_USERNAME).Value = _userName.CurrentValue

		cmd.Parameters.Add(FIELD_PASSWORD, SqlDbType.VarChar, 100)
		cmd.Parameters(FIELD_PASSWORD).Value = _password.CurrentValue

		cmd.Parameters.Add(FIELD_PORTNUMBER, SqlDbType.Int)
		cmd.Parameters(FIELD_PORTNUMBER).Value = _portNumber.CurrentValue

		cmd.Parameters.Add(FIELD_DELIVERYMETHOD, SqlDbType.Int)
		cmd.Parameters(FIELD_DELIVERYMETHOD).Value = _deliveryMethod.CurrentValue

		cmd.Parameters.Add(FIELD_PICKUPLOCATION, SqlDbType.VarChar, 200)
		cmd.Parameters(FIELD_PICKUPLOCATION).Value = _pickUpLocation.CurrentValue

		cmd.Parameters.Add(FIELD_SSLENABLED, SqlDbType.Bit)
		cmd.Parameters(FIELD_SSLENABLED).Value = _sSLEnabled.CurrentValue

		cmd.Parameters.Add(FIELD_ISENABLED, SqlDbType.Bit)
		cmd.Parameters(FIELD_ISENABLED).Value = _isEnabled.CurrentValue

		cmd.Parameters.Add(FIELD_FROMADDRESS, SqlDbType.VarChar, 300)
		cmd.Parameters(FIELD_FROMADDRESS).Value = _fromAddress.CurrentValue

		cmd.Parameters.Add(FIELD_TOADDRESSS, SqlDbType.VarChar, 300)
		cmd.Parameters(FIELD_TOADDRESSS).Value = _toAddresss.CurrentValue

		cmd.Parameters.Add(FIELD_CCADDRESS, SqlDbType.VarChar, 300)
		cmd.Parameters(FIELD_CCADDRESS).Value = _ccAddress.CurrentValue

		cmd.Parameters.Add(FIELD_SUBJECTTEMPLATE, SqlDbType.VarChar, 200)
		cmd.Parameters(FIELD_SUBJECTTEMPLATE).Value = _subjectTemplate.CurrentValue

		cmd.Parameters.Add(FIELD_BODYTEMPLATE, SqlDbType.VarChar)
		cmd.Parameters(FIELD_BODYTEMPLATE).Value = _bodyTemplate.CurrentValue

		cmd.Parameters.Add(FIELD_ISHTMLBODY, SqlDbType.Bit)
		cmd.Parameters(FIELD_ISHTMLBODY).Value = _isHtmlBody.CurrentValue

		cmd.Parameters.Add(FIELD_LOGINNAME, SqlDbType.VarChar, 30)
		cmd.Parameters(FIELD_LOGINNAME).Value = _loginName.CurrentValue

	End Sub

	''' <summary>
	''' A delete needs only the key, so MailServiceID must already hold the row's identity, either
	''' from Populate or from a previous insert.
	''' </summary>
	Private Sub InitDeleteParameters(ByVal cmd As SqlClient.SqlCommand)

		cmd.Parameters.Add(FIELD_MAILSERVICEID, SqlDbType.Int)
		cmd.Parameters(FIELD_MAILSERVICEID).Value = _mailServiceID.CurrentValue

	End Sub

#End Region

End Class
