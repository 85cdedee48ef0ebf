' Maps one row of the SysUser table to an object and writes changes back through stored
' procedures. Each column has a DataField holding a current and an original value. The constructor
' registers all the fields in the inherited _fields list, then loads defaults and length limits.
' Populate fills the fields from a SqlDataReader and marks the row Unchanged, and property setters
' report edits through DataStateChanged. Update picks an insert, update or delete from the row
' state, running ValidateField before inserts and updates, on the connection and transaction held
' by the inherited _serverConnection.
#Region "Using directives"

Imports Obtaza.CodeBase.MyDateTime
Imports Obtaza.CodeBase
Imports Obtaza.CodeBase.Attributes
Imports Obtaza.Data.Core
Imports Obtaza.Data.Core.Util
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Collections.Generic
#End Region

''' <summary>
''' Relies on _dataRowState, _fields and _serverConnection from BaseDataObject. The methods here
''' read and write those shared members instead of keeping their own state.
''' </summary>
Public Class PersistentSysUser
	Inherits Obtaza.Data.Core.BaseDataObject

	#Region "Constructors"
	''' <summary>
	''' Registration runs first so that _fields holds all 24 fields before anything validates.
	''' SetDefaults then gives each field matching current and original values, plus the Nullable
	''' and MaxLength settings that ValidateField checks.
	''' </summary>
	Public Sub New()
		InitializeDataFieldCollection()
		SetDefaults()

	End Sub
	#End Region

	#Region "Constants"
	''' <summary>
	''' Used in this class only as the table name carried by the AvValidationException that
	''' ValidateField throws.
	''' </summary>
	Public Const TABLE_NAME As String = "[SysUser]"

	''' <summary>
	''' Each constant serves three purposes: the column name Populate reads from the reader, the
	''' SqlCommand parameter name, and the name passed to DataStateChanged. Renaming one changes all
	''' three at once.
	''' </summary>
	Public Const FIELD_SYSUSERID As String = "SysUserId"
	Public Const FIELD_USERNAME As String = "Username"
	Public Const FIELD_FIRSTNAME As String = "FirstName"
	Public Const FIELD_LASTNAME As String = "LastName"
	Public Const FIELD_MIDDLENAME As String = "MiddleName"
	Public Const FIELD_SHORTNAME As String = "ShortName"
	Public Const FIELD_DISPLAYNAME As String = "DisplayName"
	Public Const FIELD_DESCRIPTION As String = "Description"
	Public Const FIELD_GENDER As String = "Gender"
	Public Const FIELD_PHONENO As String = "PhoneNo"
	Public Const FIELD_MOBILENO As String = "MobileNo"
	Public Const FIELD_FAXNO As String = "FaxNo"
	Public Const FIELD_WEBURL As String = "WebUrl"
	Public Const FIELD_EMAILADDRESS As String = "EmailAddress"
	Public Const FIELD_JOBTITLE As String = "JobTitle"
	Public Const FIELD_DEPARTMENT As String = "Department"
	Public Const FIELD_COMPANYNAME As String = "CompanyName"
	Public Const FIELD_MANAGERID As String = "ManagerId"
	Public Const FIELD_DATECREATED As String = "DateCreated"
	Public Const FIELD_CREATEDBY As String = "CreatedBy"
	Public Const FIELD_DATEMODIFIED As String = "DateModified"
	Public Const FIELD_MODIFIEDBY As String = "ModifiedBy"
	Public Const FIELD_NOTES As String = "Notes"
	Public Const FIELD_SYSNOTES As String = "SysNotes"
	#End Region

	#Region "Member Fields"
	''' <summary>
	''' The DataType given here is what ValidateField branches on, so String, DateTime and Int32
	''' fields are checked differently. The third constructor argument is True only for this key
	''' field.
	''' </summary>
	Protected _sysUserId As DataField = New DataField(FIELD_SYSUSERID, GetType(Int32), True)
	Protected _username As DataField = New DataField(FIELD_USERNAME, GetType(String), False)
	Protected _firstName As DataField = New DataField(FIELD_FIRSTNAME, GetType(String), False)
	Protected _lastName As DataField = New DataField(FIELD_LASTNAME, GetType(String), False)
	Protected _middleName As DataField = New DataField(FIELD_MIDDLENAME, GetType(String), False)
	Protected _shortName As DataField = New DataField(FIELD_SHORTNAME, GetType(String), False)
	Protected _displayName As DataField = New DataField(FIELD_DISPLAYNAME, GetType(String), False)
	Protected _description As DataField = New DataField(FIELD_DESCRIPTION, GetType(String), False)
	Protected _gender As DataField = New DataField(FIELD_GENDER, GetType(String), False)
	Protected _phoneNo As DataField = New DataField(FIELD_PHONENO, GetType(String), False)
	Protected _mobileNo As DataField = New DataField(FIELD_MOBILENO, GetType(String), False)
	Protected _faxNo As DataField = New DataField(FIELD_FAXNO, GetType(String), False)
	Protected _webUrl As DataField = New DataField(FIELD_WEBURL, GetType(String), False)
	Protected _emailAddress As DataField = New DataField(FIELD_EMAILADDRESS, GetType(String), False)
	Protected _jobTitle As DataField = New DataField(FIELD_JOBTITLE, GetType(String), False)
	Protected _department As DataField = New DataField(FIELD_DEPARTMENT, GetType(String), False)
	Protected _companyName As DataField = New DataField(FIELD_COMPANYNAME, GetType(String), False)
	''' <summary>
	''' Int32 fields get no check in ValidateField, so any ManagerId value, including the default 0,
	''' passes validation.
	''' </summary>
	Protected _managerId As DataField = New DataField(FIELD_MANAGERID, GetType(Int32), False)
	''' <summary>
	''' SetDefaults never sets Nullable for the two date fields. Whether their MinValue default is
	''' rejected therefore depends on the Nullable value the DataField already has.
	''' </summary>
	Protected _dateCreated As DataField = New DataField(FIELD_DATECREATED, GetType(DateTime), False)
	Protected _createdBy As DataField = New DataField(FIELD_CREATEDBY, GetType(String), False)
	Protected _dateModified As DataField = New DataField(FIELD_DATEMODIFIED, GetType(DateTime), False)
	Protected _modifiedBy As DataField = New DataField(FIELD_MODIFIEDBY, GetType(String), False)
	Protected _notes As DataField = New DataField(FIELD_NOTES, GetType(String), False)
	Protected _sysNotes As DataField = New DataField(FIELD_SYSNOTES, GetType(String), False)
	#End Region

	#Region "Properties"
	''' <summary>
	''' SysUserId is 0 after construction and gets its real value from the insert's return value in
	''' Update. InitUpdateParameters and InitDeleteParameters send it to pick the row.
	''' </summary>
	<PrimaryKeyAttribute()>
	Public Property SysUserId() As Int32
		Get
			Return CType(_sysUserId.CurrentValue, Int32)
		End Get
		Set(ByVal value As Int32)
			' The state change is reported only when the value differs, but IsDirty is set on
			' every assignment. Assigning the same value again therefore marks the field dirty
			' without calling DataStateChanged.
			If _sysUserId.CurrentValue <> value Then
				DataStateChanged(DataRowState.Modified, FIELD_SYSUSERID)
			End If
			_sysUserId.CurrentValue = value
			_sysUserId.IsDirty = True
		End Set
	End Property

	''' <summary>
	''' SetDefaults makes Username required and limits it to 30 characters. ValidateField reports a
	''' value of only spaces as missing and a 31-character value as an overflow.
	''' </summary>
	Public Property Username() As String
		Get
			Return CType(_username.CurrentValue, String)
		End Get
		Set(ByVal value As String)
			If _username.CurrentValue <> value Then
				DataStateChanged(DataRowState.Modified, FIELD_USERNAME)
			End If
			_username.CurrentValue = value
			_username.IsDirty = True
		End Set
	End Property

	''' <summary>
	''' Required and limited to 50 characters by SetDefaults. The setter accepts anything, and the
	''' limits are enforced only when Update calls ValidateField.
	''' </summary>
	Public Property FirstName() As String
		Get
			Return CType(_firstName.CurrentValue, String)
		End Get
		Set(ByVal value As String)
			If _firstName.CurrentValue <> value Then
				DataStateChanged(DataRowState.Modified, FIELD_FIRSTNAME)
			End If
			_firstName.CurrentValue = value
			_firstName.IsDirty = True
		End Set
	End Property

	''' <summary>
	''' Required like FirstName, with the same 50-character limit.
	''' </summary>
	Public Property LastName() As String
		Get
			Return CType(_lastName.CurrentValue, String)
		End Get
		Set(ByVal value As String)
			If _lastName.CurrentValue <> value Then
				DataStateChanged(DataRowState.Modified, FIELD_LASTNAME)
			End If
			_lastName.CurrentValue = value
			_lastName.IsDirty = True
		End Set
	End Property

	Public Property MiddleName() As String
		Get
			Return CType(_middleName.CurrentValue, String)
		End Get
		Set(ByVal value As String)
			If _middleName.CurrentValue <> value Then
				DataStateChanged(DataRowState.Modified, FIELD_MIDDLENAME)
			End If
			_middleName.CurrentValue = value
			_middleName.IsDirty = True
		End Set
	End Property

	Public Property ShortName() As String
		Get
			Return CType(_shortName.CurrentValue, String)
		End Get
		Set(ByVal value As String)
			If _shortName.CurrentValue <> value Then
				DataStateChanged(DataRowState.Modified, FIELD_SHORTNAME)
			End If
			_shortName.CurrentValue = value
			_shortName.IsDirty = True
		End Set
	End Property

	Public Property DisplayName() As String
		Get
			Return CType(_displayName.CurrentValue, String)
		End Get
		Set(ByVal value As String)
			If _displayName.CurrentValue <> value Then
				DataStateChanged(DataRowState.Modified, FIELD_DISPLAYNAME)
			End If
			_displayName.CurrentValue = value
			_displayName.IsDirty = True
		End Set
	End Property

	Public Property Description() As String
		Get
			Return CType(_description.CurrentValue, String)
		End Get
		Set(ByVal value As String)
			If _description.CurrentValue <> value Then
				DataStateChanged(DataRowState.Modified, FIELD_DESCRIPTION)
			End If
			_description.CurrentValue = value
			_description.IsDirty = True
		End Set
	End Property

	''' <summary>
	''' The limit is 1 character. A two-letter value passes this setter but makes ValidateField add
	''' an AvDataOverflowException on the next insert or update.
	''' </summary>
	Public Property Gender() As String
		Get
			Return CType(_gender.CurrentValue, String)
		End Get
		Set(ByVal value As String)
			If _gender.CurrentValue <> value Then
				DataStateChanged(DataRowState.Modified, FIELD_GENDER)
			End If
			_gender.CurrentValue = value
			_gender.IsDirty = True
		End Set
	End Property

	Public Property PhoneNo() As String
		Get
			Return CType(_phoneNo.CurrentValue, String)
		End Get
		Set(ByVal value As String)
			If _phoneNo.CurrentValue <> value Then
				DataStateChanged(DataRowState.Modified, FIELD_PHONENO)
			End If
			_phoneNo.CurrentValue = value
			_phoneNo.IsDirty = True
		End Set
	End Property

	Public Property MobileNo() As String
		Get
			Return CType(_mobileNo.CurrentValue, String)
		End Get
		Set(ByVal value As String)
			If _mobileNo.CurrentValue <> value Then
				DataStateChanged(DataRowState.Modified, FIELD_MOBILENO)
			End If
			_mobileNo.CurrentValue = value
			_mobileNo.IsDirty = True
		End Set
	End Property

	Public Property FaxNo() As String
		Get
			Return CType(_faxNo.CurrentValue, String)
		End Get
		Set(ByVal value As String)
			If _faxNo.CurrentValue <> value Then
				DataStateChanged(DataRowState.Modified, FIELD_FAXNO)
			End If
			_faxNo.CurrentValue = value
			_faxNo.IsDirty = True
		End Set
	End Property

	''' <summary>
	''' Limited to 100 characters. No format check is applied anywhere in this class, only the
	''' length check.
	''' </summary>
	Public Property WebUrl() As String
		Get
			Return CType(_webUrl.CurrentValue, String)
		End Get
		Set(ByVal value As String)
			If _webUrl.CurrentValue <> value Then
				DataStateChanged(DataRowState.Modified, FIELD_WEBURL)
			End If
			_webUrl.CurrentValue = value
			_webUrl.IsDirty = True
		End Set
	End Property

	''' <summary>
	''' Limited to 60 characters. Like every string field here, the length is checked only in
	''' ValidateField.
	''' </summary>
	Public Property EmailAddress() As String
		Get
			Return CType(_emailAddress.CurrentValue, String)
		End Get
		Set(ByVal value As String)
			If _emailAddress.CurrentValue <> value Then
				DataStateChanged(DataRowState.Modified, FIELD_EMAILADDRESS)
			End If
			_emailAddress.CurrentValue = value
			_emailAddress.IsDirty = True
		End Set
	End Property

	Public Property JobTitle() As String
		Get
			Return CType(_jobTitle.CurrentValue, String)
		End Get
		Set(ByVal value As String)
			If _jobTitle.CurrentValue <> value Then
				DataStateChanged(DataRowState.Modified, FIELD_JOBTITLE)
			End If
			_jobTitle.CurrentValue = value
			_jobTitle.IsDirty = True
		End Set
	End Property

	''' <summary>
	''' Limited to 50 characters, the same size sent as the VarChar length for the Department
	''' parameter.
	''' </summary>
	Public Property Department() As String
		Get
			Return CType(_department.CurrentValue, String)
		End Get
		Set(ByVal value As String)
			If _department.CurrentValue <> value Then
				DataStateChanged(DataRowState.Modified, FIELD_DEPARTMENT)
			End If
			_department.CurrentValue = value
			_department.IsDirty = True
		End Set
	End Property

	Public Property CompanyName() As String
		Get
			Return CType(_companyName.CurrentValue, String)
		End Get
		Set(ByVal value As String)
			If _companyName.CurrentValue <> value Then
				DataStateChanged(DataRowState.Modified, FIELD_COMPANYNAME)
			End If
			_companyName.CurrentValue = value
			_companyName.IsDirty = True
		End Set
	End Property

	Public Property ManagerId() As Int32
		Get
			Return CType(_managerId.CurrentValue, Int32)
		End Get
		Set(ByVal value As Int32)
			' The change test compares the stored value with the new Int32, so assigning 0 to a
			' fresh object does not report a change.
			If _managerId.CurrentValue <> value Then
				DataStateChanged(DataRowState.Modified, FIELD_MANAGERID)
			End If
			_managerId.CurrentValue = value
			_managerId.IsDirty = True
		End Set
	End Property

	''' <summary>
	''' Update never fills the date and user audit columns itself. InitAddParameters and
	''' InitUpdateParameters send whatever the caller assigned, or the MinValue default if nothing
	''' was assigned.
	''' </summary>
	Public Property DateCreated() As DateTime
		Get
			Return CType(_dateCreated.CurrentValue, DateTime)
		End Get
		Set(ByVal value As DateTime)
			If _dateCreated.CurrentValue <> value Then
				DataStateChanged(DataRowState.Modified, FIELD_DATECREATED)
			End If
			_dateCreated.CurrentValue = value
			_dateCreated.IsDirty = True
		End Set
	End Property

	''' <summary>
	''' Limited to 30 characters. It is sent on both insert and update, so an update rewrites it
	''' with the current value.
	''' </summary>
	Public Property CreatedBy() As String
		Get
			Return CType(_createdBy.CurrentValue, String)
		End Get
		Set(ByVal value As String)
			If _createdBy.CurrentValue <> value Then
				DataStateChanged(DataRowState.Modified, FIELD_CREATEDBY)
			End If
			_createdBy.CurrentValue = value
			_createdBy.IsDirty = True
		End Set
	End Property

	''' <summary>
	''' Like DateCreated, this holds MinValue until the caller sets it, and that value is sent as-is
	''' in the DateTime parameter.
	''' </summary>
	Public Property DateModified() As DateTime
		Get
			Return CType(_dateModified.CurrentValue, DateTime)
		End Get
		Set(ByVal value As DateTime)
			If _dateModified.CurrentValue <> value Then
				DataStateChanged(DataRowState.Modified, FIELD_DATEMODIFIED)
			End If
			_dateModified.CurrentValue = value
			_dateModified.IsDirty = True
		End Set
	End Property

	''' <summary>
	''' Limited to 30 characters, the same as CreatedBy.
	''' </summary>
	Public Property ModifiedBy() As String
		Get
			Return CType(_modifiedBy.CurrentValue, String)
		End Get
		Set(ByVal value As String)
			If _modifiedBy.CurrentValue <> value Then
				DataStateChanged(DataRowState.Modified, FIELD_MODIFIEDBY)
			End If
			_modifiedBy.CurrentValue = value
			_modifiedBy.IsDirty = True
		End Set
	End Property

	Public Property Notes() As String
		Get
			Return CType(_notes.CurrentValue, String)
		End Get
		Set(ByVal value As String)
			If _notes.CurrentValue <> value Then
				DataStateChanged(DataRowState.Modified, FIELD_NOTES)
			End If
			_notes.CurrentValue = value
			_notes.IsDirty = True
		End Set
	End Property

	''' <summary>
	''' Limited to 100 characters, the last field registered and the last parameter bound.
	''' </summary>
	Public Property SysNotes() As String
		Get
			Return CType(_sysNotes.CurrentValue, String)
		End Get
		Set(ByVal value As String)
			If _sysNotes.CurrentValue <> value Then
				DataStateChanged(DataRowState.Modified, FIELD_SYSNOTES)
			End If
			_sysNotes.CurrentValue = value
			_sysNotes.IsDirty = True
		End Set
	End Property

	#End Region

	#Region "Base Methods"

	''' <summary>
	''' Copies each non-null column into both CurrentValue and OriginalValue, so a freshly read row
	''' shows no difference between them. A DBNull column leaves the field at the value it already
	''' held, which on a new object is the default from SetDefaults. Each of the 24 columns is
	''' looked up by name, so the reader must be positioned on a row that has every one of them.
	''' </summary>
	Protected Overrides Sub Populate(ByVal reader As SqlDataReader)
		If Not IsDBNull(reader(FIELD_SYSUSERID)) Then
			_sysUserId.CurrentValue = reader(FIELD_SYSUSERID)
			_sysUserId.OriginalValue = reader(FIELD_SYSUSERID)
		End If
		If Not IsDBNull(reader(FIELD_USERNAME)) Then
			_username.CurrentValue = reader(FIELD_USERNAME)
			_username.OriginalValue = reader(FIELD_USERNAME)
		End If
		If Not IsDBNull(reader(FIELD_FIRSTNAME)) Then
			_firstName.CurrentValue = reader(FIELD_FIRSTNAME)
			_firstName.OriginalValue = reader(FIELD_FIRSTNAME)
		End If
		If Not IsDBNull(reader(FIELD_LASTNAME)) Then
			_lastName.CurrentValue = reader(FIELD_LASTNAME)
			_lastName.OriginalValue = reader(FIELD_LASTNAME)
		End If
		If Not IsDBNull(reader(FIELD_MIDDLENAME)) Then
			_middleName.CurrentValue = reader(FIELD_MIDDLENAME)
			_middleName.OriginalValue = reader(FIELD_MIDDLENAME)
		End If
		If Not IsDBNull(reader(FIELD_SHORTNAME)) Then
			_shortName.CurrentValue = reader(FIELD_SHORTNAME)
			_shortName.OriginalValue = reader(FIELD_SHORTNAME)
		End If
		If Not IsDBNull(reader(FIELD_DISPLAYNAME)) Then
			_displayName.CurrentValue = reader(FIELD_DISPLAYNAME)
			_displayName.OriginalValue = reader(FIELD_DISPLAYNAME)
		End If
		If Not IsDBNull(reader(FIELD_DESCRIPTION)) Then
			_description.CurrentValue = reader(FIELD_DESCRIPTION)
			_description.OriginalValue = reader(FIELD_DESCRIPTION)
		End If
		If Not IsDBNull(reader(FIELD_GENDER)) Then
			_gender.CurrentValue = reader(FIELD_GENDER)
			_gender.OriginalValue = reader(FIELD_GENDER)
		End If
		If Not IsDBNull(reader(FIELD_PHONENO)) Then
			_phoneNo.CurrentValue = reader(FIELD_PHONENO)
			_phoneNo.OriginalValue = reader(FIELD_PHONENO)
		End If
		If Not IsDBNull(reader(FIELD_MOBILENO)) Then
			_mobileNo.CurrentValue = reader(FIELD_MOBILENO)
			_mobileNo.OriginalValue = reader(FIELD_MOBILENO)
		End If
		If Not IsDBNull(reader(FIELD_FAXNO)) Then
			_faxNo.CurrentValue = reader(FIELD_FAXNO)
			_faxNo.OriginalValue = reader(FIELD_FAXNO)
		End If
		If Not IsDBNull(reader(FIELD_WEBURL)) Then
			_webUrl.CurrentValue = reader(FIELD_WEBURL)
			_webUrl.OriginalValue = reader(FIELD_WEBURL)
		End If
		If Not IsDBNull(reader(FIELD_EMAILADDRESS)) Then
			_emailAddress.CurrentValue = reader(FIELD_EMAILADDRESS)
			_emailAddress.OriginalValue = reader(FIELD_EMAILADDRESS)
		End If
		If Not IsDBNull(reader(FIELD_JOBTITLE)) Then
			_jobTitle.CurrentValue = reader(FIELD_JOBTITLE)
			_jobTitle.OriginalValue = reader(FIELD_JOBTITLE)
		End If
		If Not IsDBNull(reader(FIELD_DEPARTMENT)) Then
			_department.CurrentValue = reader(FIELD_DEPARTMENT)
			_department.OriginalValue = reader(FIELD_DEPARTMENT)
		End If
		If Not IsDBNull(reader(FIELD_COMPANYNAME)) Then
			_companyName.CurrentValue = reader(FIELD_COMPANYNAME)
			_companyName.OriginalValue = reader(FIELD_COMPANYNAME)
		End If
		If Not IsDBNull(reader(FIELD_MANAGERID)) Then
			_managerId.CurrentValue = reader(FIELD_MANAGERID)
			_managerId.OriginalValue = reader(FIELD_MANAGERID)
		End If
		If Not IsDBNull(reader(FIELD_DATECREATED)) Then
			_dateCreated.CurrentValue = reader(FIELD_DATECREATED)
			_dateCreated.OriginalValue = reader(FIELD_DATECREATED)
		End If
		If Not IsDBNull(reader(FIELD_CREATEDBY)) Then
			_createdBy.CurrentValue = reader(FIELD_CREATEDBY)
			_createdBy.OriginalValue = reader(FIELD_CREATEDBY)
		End If
		If Not IsDBNull(reader(FIELD_DATEMODIFIED)) Then
			_dateModified.CurrentValue = reader(FIELD_DATEMODIFIED)
			_dateModified.OriginalValue = reader(FIELD_DATEMODIFIED)
		End If
		If Not IsDBNull(reader(FIELD_MODIFIEDBY)) Then
			_modifiedBy.CurrentValue = reader(FIELD_MODIFIEDBY)
			_modifiedBy.OriginalValue = reader(FIELD_MODIFIEDBY)
		End If
		If Not IsDBNull(reader(FIELD_NOTES)) Then
			_notes.CurrentValue = reader(FIELD_NOTES)
			_notes.OriginalValue = reader(FIELD_NOTES)
		End If
		If Not IsDBNull(reader(FIELD_SYSNOTES)) Then
			_sysNotes.CurrentValue = reader(FIELD_SYSNOTES)
			_sysNotes.OriginalValue = reader(FIELD_SYSNOTES)
		End If
		' Values are written straight to the fields rather than through the setters, so
		' DataStateChanged never fires here. Setting Unchanged last means an Update right after
		' Populate returns without touching the database.
		_dataRowState = DataRowState.Unchanged
	End Sub

	''' <summary>
	''' Sends the pending change as one stored-procedure call, then resets the state to Unchanged so
	''' a second Update does nothing.
	''' </summary>
	Public Overrides Sub Update()
		' Nothing is pending, so no command is built and no connection is used.
		If _dataRowState = DataRowState.Unchanged Then
			Return
		End If

		Using commandPersistentSysUser As SqlCommand = New SqlCommand()

			' Using the shared connection and ActiveTransaction lets the caller commit or roll
			' back this call together with others on the same connection.
			commandPersistentSysUser.Connection = _serverConnection.ActiveConnection
			commandPersistentSysUser.CommandType = CommandType.StoredProcedure
			commandPersistentSysUser.Transaction = _serverConnection.ActiveTransaction
			
			If _dataRowState = DataRowState.Added Then
				' Validation runs before any command executes. A bad field throws
				' AvValidationException, nothing is sent, and the state stays Added.
				ValidateField()
				commandPersistentSysUser.CommandText = "sysuser_Insert"
				Me.InitAddParameters(commandPersistentSysUser)
			ElseIf _dataRowState = DataRowState.Modified Then
				ValidateField()
				commandPersistentSysUser.CommandText = "sysuser_Update"
				Me.InitUpdateParameters(commandPersistentSysUser)
			ElseIf _dataRowState = DataRowState.Deleted Then
				' A delete skips validation and sends only the key, so invalid field values do not
				' block it.
				commandPersistentSysUser.CommandText = "sysuser_DeleteByDbKey"
				InitDeleteParameters(commandPersistentSysUser)
			End If

			' If this call throws, the lines below are skipped, so _dataRowState keeps its pending
			' value and a later Update repeats the same action.
			commandPersistentSysUser.ExecuteNonQuery()

			If _dataRowState = DataRowState.Added Then
				' The ReturnValue parameter added by InitAddParameters is read as the new
				' SysUserId. It is copied into both values, so a later update or delete sends this
				' key.
				_sysUserId.CurrentValue = commandPersistentSysUser.Parameters("ReturnValue").Value
				_sysUserId.OriginalValue = _sysUserId.CurrentValue
			End If
		End Using

		' Runs only after a successful execute, and marks the object as matching the stored row.
		_dataRowState = Global.System.Data.DataRowState.Unchanged
	End Sub

	''' <summary>
	''' An override decides what reaches _fields. A field it does not add is skipped by
	''' ValidateField.
	''' </summary>
	Protected Overridable Sub OnAddingDataFieldToCollection(ByVal field As DataField)
		_fields.Add(field)
	End Sub

	''' <summary>
	''' Adds the fields in column order. That order is also the order in which ValidateField
	''' collects its exceptions.
	''' </summary>
	Protected Sub InitializeDataFieldCollection()
		OnAddingDataFieldToCollection(_sysUserId)
		OnAddingDataFieldToCollection(_username)
		OnAddingDataFieldToCollection(_firstName)
		OnAddingDataFieldToCollection(_lastName)
		OnAddingDataFieldToCollection(_middleName)
		OnAddingDataFieldToCollection(_shortName)
		OnAddingDataFieldToCollection(_displayName)
		OnAddingDataFieldToCollection(_description)
		OnAddingDataFieldToCollection(_gender)
		OnAddingDataFieldToCollection(_phoneNo)
		OnAddingDataFieldToCollection(_mobileNo)
		OnAddingDataFieldToCollection(_faxNo)
		OnAddingDataFieldToCollection(_webUrl)
		OnAddingDataFieldToCollection(_emailAddress)
		OnAddingDataFieldToCollection(_jobTitle)
		OnAddingDataFieldToCollection(_department)
		OnAddingDataFieldToCollection(_companyName)
		OnAddingDataFieldToCollection(_managerId)
		OnAddingDataFieldToCollection(_dateCreated)
		OnAddingDataFieldToCollection(_createdBy)
		OnAddingDataFieldToCollection(_dateModified)
		OnAddingDataFieldToCollection(_modifiedBy)
		OnAddingDataFieldToCollection(_notes)
		OnAddingDataFieldToCollection(_sysNotes)
	End Sub

	''' <summary>
	''' Checks each registered field and collects every problem before throwing once, so the caller
	''' sees all the bad fields from a single Update. A non-nullable String that is empty after
	''' trimming is missing, and a non-nullable DateTime equal to MinValue is invalid. Any String
	''' longer than its MaxLength overflows, whether it is nullable or not.
	''' </summary>
	Protected Overridable Sub ValidateField()
		Dim exceptions As List(Of AvDataException)
		Dim hasError As Boolean = False
		exceptions = New List(Of AvDataException)()

		For Each field As DataField In _fields
			If Not field.Nullable Then
				If field.DataType Is GetType(String) Then
					' The trim applies only to this emptiness test. For example, "   " is reported
					' as missing, while " Ann " passes and is stored with its spaces.
					If field.CurrentValue.ToString().Trim() = String.Empty Then
						hasError = True
						exceptions.Add(New AvMissingDataException(field))
					End If
				ElseIf field.DataType Is GetType(DateTime) AndAlso field.CurrentValue = MinValue Then
					hasError = True
					exceptions.Add(New AvInvalidDataException(field))
				End If
			End If
			' This check runs for nullable strings too, and it counts the untrimmed length. For
			' example, "Smith" followed by 46 spaces is 51 characters, which overflows LastName's
			' limit of 50.
			If field.DataType Is GetType(String) AndAlso field.CurrentValue.ToString().Length > field.MaxLength Then
				hasError = True
				exceptions.Add(New AvDataOverflowException(field))
			End If
		Next

		' hasError is True exactly when at least one exception was collected. The list goes into
		' the single exception that is thrown.
		If hasError Then
			Throw New AvValidationException("Update", TABLE_NAME, exceptions)
		End If
	End Sub
	#End Region

	#Region "Private Methods"
	''' <summary>
	''' Gives every field equal current and original values, so a new object starts with no
	''' differences. It also sets the Nullable and MaxLength values that ValidateField reads. Each
	''' MaxLength equals the VarChar size in InitAddParameters and InitUpdateParameters, and the two
	''' must change together.
	''' </summary>
	Private Sub SetDefaults()
		_sysUserId.CurrentValue = 0
		_sysUserId.OriginalValue = _sysUserId.CurrentValue
		' Only SysUserId, Username, FirstName and LastName have Nullable set to False here.
		' SysUserId is Int32, so ValidateField applies no emptiness check to it.
		_sysUserId.Nullable = False
		' The key is identity-valued, which is why InitAddParameters leaves it out and Update
		' reads it back after the insert.
		_sysUserId.IsIdentity = True
		_username.CurrentValue = String.Empty
		_username.OriginalValue = _username.CurrentValue
		_username.Nullable = False
		_username.MaxLength = 30
		_firstName.CurrentValue = String.Empty
		_firstName.OriginalValue = _firstName.CurrentValue
		_firstName.Nullable = False
		_firstName.MaxLength = 50
		_lastName.CurrentValue = String.Empty
		_lastName.OriginalValue = _lastName.CurrentValue
		_lastName.Nullable = False
		_lastName.MaxLength = 50
		_middleName.CurrentValue = String.Empty
		_middleName.OriginalValue = _middleName.CurrentValue
		_middleName.MaxLength = 50
		_shortName.CurrentValue = String.Empty
		_shortName.OriginalValue = _shortName.CurrentValue
		_shortName.MaxLength = 20
		_displayName.CurrentValue = String.Empty
		_displayName.OriginalValue = _displayName.CurrentValue
		_displayName.MaxLength = 50
		_description.CurrentValue = String.Empty
		_description.OriginalValue = _description.CurrentValue
		_description.MaxLength = 100
		_gender.CurrentValue = String.Empty
		_gender.OriginalValue = _gender.CurrentValue
		' A one-character column. The same size is sent as the VarChar length for Gender.
		_gender.MaxLength = 1
		_phoneNo.CurrentValue = String.Empty
		_phoneNo.OriginalValue = _phoneNo.CurrentValue
		_phoneNo.MaxLength = 30
		_mobileNo.CurrentValue = String.Empty
		_mobileNo.OriginalValue = _mobileNo.CurrentValue
		_mobileNo.MaxLength = 30
		_faxNo.CurrentValue = String.Empty
		_faxNo.OriginalValue = _faxNo.CurrentValue
		_faxNo.MaxLength = 30
		_webUrl.CurrentValue = String.Empty
		_webUrl.OriginalValue = _webUrl.CurrentValue
		_webUrl.MaxLength = 100
		_emailAddress.CurrentValue = String.Empty
		_emailAddress.OriginalValue = _emailAddress.CurrentValue
		_emailAddress.MaxLength = 60
		_jobTitle.CurrentValue = String.Empty
		_jobTitle.OriginalValue = _jobTitle.CurrentValue
		_jobTitle.MaxLength = 60
		_department.CurrentValue = String.Empty
		_department.OriginalValue = _department.CurrentValue
		_department.MaxLength = 50
		_companyName.CurrentValue = String.Empty
		_companyName.OriginalValue = _companyName.CurrentValue
		_companyName.MaxLength = 50
		' No MaxLength is set for ManagerId because ValidateField applies the length rule only to
		' String fields.
		_managerId.CurrentValue = 0
		_managerId.OriginalValue = _managerId.CurrentValue
		' MinValue is the value ValidateField treats as invalid for non-nullable DateTime fields.
		_dateCreated.CurrentValue = MinValue
		_dateCreated.OriginalValue = _dateCreated.CurrentValue
		_createdBy.CurrentValue = String.Empty
		_createdBy.OriginalValue = _createdBy.CurrentValue
		_createdBy.MaxLength = 30
		_dateModified.CurrentValue = MinValue
		_dateModified.OriginalValue = _dateModified.CurrentValue
		_modifiedBy.CurrentValue = String.Empty
		_modifiedBy.OriginalValue = _modifiedBy.CurrentValue
		_modifiedBy.MaxLength = 30
		_notes.CurrentValue = String.Empty
		_notes.OriginalValue = _notes.CurrentValue
		_notes.MaxLength = 100
		_sysNotes.CurrentValue = String.Empty
		_sysNotes.OriginalValue = _sysNotes.CurrentValue
		_sysNotes.MaxLength = 100
	End Sub
	
	''' <summary>
	''' Binds every column except SysUserId, which comes back through the ReturnValue parameter once
	''' the insert has run. Parameter names are the bare column names from the constants, and the
	''' VarChar sizes repeat the MaxLength values from SetDefaults.
	''' </summary>
	Private Sub InitAddParameters(ByVal cmd As SqlCommand)
		cmd.Parameters.Add(FIELD_USERNAME, SqlDbType.VarChar, 30)
		cmd.Parameters(FIELD_USERNAME).Value = _username.CurrentValue
		cmd.Parameters.Add(FIELD_FIRSTNAME, SqlDbType.VarChar, 50)
		cmd.Parameters(FIELD_FIRSTNAME).Value = _firstName.CurrentValue
		cmd.Parameters.Add(FIELD_LASTNAME, SqlDbType.VarChar, 50)
		cmd.Parameters(FIELD_LASTNAME).Value = _lastName.CurrentValue
		cmd.Parameters.Add(FIELD_MIDDLENAME, SqlDbType.VarChar, 50)
		cmd.Parameters(FIELD_MIDDLENAME).Value = _middleName.CurrentValue
		cmd.Parameters.Add(FIELD_SHORTNAME, SqlDbType.VarChar, 20)
		cmd.Parameters(FIELD_SHORTNAME).Value = _shortName.CurrentValue
		cmd.Parameters.Add(FIELD_DISPLAYNAME, SqlDbType.VarChar, 50)
		cmd.Parameters(FIELD_DISPLAYNAME).Value = _displayName.CurrentValue
		cmd.Parameters.Add(FIELD_DESCRIPTION, SqlDbType.VarChar, 100)
		cmd.Parameters(FIELD_DESCRIPTION).Value = _description.CurrentValue
		cmd.Parameters.Add(FIELD_GENDER, SqlDbType.VarChar, 1)
		cmd.Parameters(FIELD_GENDER).Value = _gender.CurrentValue
		cmd.Parameters.Add(FIELD_PHONENO, SqlDbType.VarChar, 30)
		cmd.Parameters(FIELD_PHONENO).Value = _phoneNo.CurrentValue
		cmd.Parameters.Add(FIELD_MOBILENO, SqlDbType.VarChar, 30)
		cmd.Parameters(FIELD_MOBILENO).Value = _mobileNo.CurrentValue
		cmd.Parameters.Add(FIELD_FAXNO, SqlDbType.VarChar, 30)
		cmd.Parameters(FIELD_FAXNO).Value = _faxNo.CurrentValue
		cmd.Parameters.Add(FIELD_WEBURL, SqlDbType.VarChar, 100)
		cmd.Parameters(FIELD_WEBURL).Value = _webUrl.CurrentValue
		cmd.Parameters.Add(FIELD_EMAILADDRESS, SqlDbType.VarChar, 60)
		cmd.Parameters(FIELD_EMAILADDRESS).Value = _emailAddress.CurrentValue
		cmd.Parameters.Add(FIELD_JOBTITLE, SqlDbType.VarChar, 60)
		cmd.Parameters(FIELD_JOBTITLE).Value = _jobTitle.CurrentValue
		cmd.Parameters.Add(FIELD_DEPARTMENT, SqlDbType.VarChar, 50)
		cmd.Parameters(FIELD_DEPARTMENT).Value = _department.CurrentValue
		cmd.Parameters.Add(FIELD_COMPANYNAME, SqlDbType.VarChar, 50)
		cmd.Parameters(FIELD_COMPANYNAME).Value = _companyName.CurrentValue
		cmd.Parameters.Add(FIELD_MANAGERID, SqlDbType.Int)
		cmd.Parameters(FIELD_MANAGERID).Value = _managerId.CurrentValue
		cmd.Parameters.Add(FIELD_DATECREATED, SqlDbType.DateTime)
		cmd.Parameters(FIELD_DATECREATED).Value = _dateCreated.CurrentValue
		cmd.Parameters.Add(FIELD_CREATEDBY, SqlDbType.VarChar, 30)
		cmd.Parameters(FIELD_CREATEDBY).Value = _createdBy.CurrentValue
		cmd.Parameters.Add(FIELD_DATEMODIFIED, SqlDbType.DateTime)
		cmd.Parameters(FIELD_DATEMODIFIED).Value = _dateModified.CurrentValue
		cmd.Parameters.Add(FIELD_MODIFIEDBY, SqlDbType.VarChar, 30)
		cmd.Parameters(FIELD_MODIFIEDBY).Value = _modifiedBy.CurrentValue
		cmd.Parameters.Add(FIELD_NOTES, SqlDbType.VarChar, 100)
		cmd.Parameters(FIELD_NOTES).Value = _notes.CurrentValue
		cmd.Parameters.Add(FIELD_SYSNOTES, SqlDbType.VarChar, 100)
		cmd.Parameters(FIELD_SYSNOTES).Value = _sysNotes.CurrentValue
		' With ParameterDirection.ReturnValue this parameter receives the procedure's RETURN
		' value. Update reads it by this same name, so the two strings must match.
		cmd.Parameters.Add("ReturnValue", SqlDbType.Int)
		cmd.Parameters("ReturnValue").Direction = ParameterDirection.ReturnValue
	End Sub
	
	''' <summary>
	''' Binds the same columns as the insert plus SysUserId to identify the row. There is no return
	''' parameter, so nothing is read back after a modification.
	''' </summary>
	Private Sub InitUpdateParameters(ByVal cmd As SqlCommand)
		cmd.Parameters.Add(FIELD_SYSUSERID, SqlDbType.Int)
		cmd.Parameters(FIELD_SYSUSERID).Value = _sysUserId.CurrentValue
		cmd.Parameters.Add(FIELD_USERNAME, SqlDbType.VarChar, 30)
		cmd.Parameters(FIELD_USERNAME).Value = _username.CurrentValue
		cmd.Parameters.Add(FIELD_FIRSTNAME, SqlDbType.VarChar, 50)
		cmd.Parameters(FIELD_FIRSTNAME).Value = _firstName.CurrentValue
		cmd.Parameters.Add(FIELD_LASTNAME, SqlDbType.VarChar, 50)
		cmd.Parameters(FIELD_LASTNAME).Value = _lastName.CurrentValue
		cmd.Parameters.Add(FIELD_MIDDLENAME, SqlDbType.VarChar, 50)
		cmd.Parameters(FIELD_MIDDLENAME).Value = _middleName.CurrentValue
		cmd.Parameters.Add(FIELD_SHORTNAME, SqlDbType.VarChar, 20)
		cmd.Parameters(FIELD_SHORTNAME).Value = _shortName.CurrentValue
		cmd.Parameters.Add(FIELD_DISPLAYNAME, SqlDbType.VarChar, 50)
		cmd.Parameters(FIELD_DISPLAYNAME).Value = _displayName.CurrentValue
		cmd.Parameters.Add(FIELD_DESCRIPTION, SqlDbType.VarChar, 100)
		cmd.Parameters(FIELD_DESCRIPTION).Value = _description.CurrentValue
		cmd.Parameters.Add(FIELD_GENDER, SqlDbType.VarChar, 1)
		cmd.Parameters(FIELD_GENDER).Value = _gender.CurrentValue
		cmd.Parameters.Add(FIELD_PHONENO, SqlDbType.VarChar, 30)
		cmd.Parameters(FIELD_PHONENO).Value = _phoneNo.CurrentValue
		cmd.Parameters.Add(FIELD_MOBILENO, SqlDbType.VarChar, 30)
		cmd.Parameters(FIELD_MOBILENO).Value = _mobileNo.CurrentValue
		cmd.Parameters.Add(FIELD_FAXNO, SqlDbType.VarChar, 30)
		cmd.Parameters(FIELD_FAXNO).Value = _faxNo.CurrentValue
		cmd.Parameters.Add(FIELD_WEBURL, SqlDbType.VarChar, 100)
		cmd.Parameters(FIELD_WEBURL).Value = _webUrl.CurrentValue
		cmd.Parameters.Add(FIELD_EMAILADDRESS, SqlDbType.VarChar, 60)
		cmd.Parameters(FIELD_EMAILADDRESS).Value = _emailAddress.CurrentValue
		cmd.Parameters.Add(FIELD_JOBTITLE, SqlDbType.VarChar, 60)
		cmd.Parameters(FIELD_JOBTITLE).Value = _jobTitle.CurrentValue
		cmd.Parameters.Add(FIELD_DEPARTMENT, SqlDbType.VarChar, 50)
		cmd.Parameters(FIELD_DEPARTMENT).Value = _department.CurrentValue
		cmd.Parameters.Add(FIELD_COMPANYNAME, SqlDbType.VarChar, 50)
		cmd.Parameters(FIELD_COMPANYNAME).Value = _companyName.CurrentValue
		cmd.Parameters.Add(FIELD_MANAGERID, SqlDbType.Int)
		cmd.Parameters(FIELD_MANAGERID).Value = _managerId.CurrentValue
		cmd.Parameters.Add(FIELD_DATECREATED, SqlDbType.DateTime)
		cmd.Parameters(FIELD_DATECREATED).Value = _dateCreated.CurrentValue
		cmd.Parameters.Add(FIELD_CREATEDBY, SqlDbType.VarChar, 30)
		cmd.Parameters(FIELD_CREATEDBY).Value = _createdBy.CurrentValue
		cmd.Parameters.Add(FIELD_DATEMODIFIED, SqlDbType.DateTime)
		cmd.Parameters(FIELD_DATEMODIFIED).Value = _dateModified.CurrentValue
		cmd.Parameters.Add(FIELD_MODIFIEDBY, SqlDbType.VarChar, 30)
		cmd.Parameters(FIELD_MODIFIEDBY).Value = _modifiedBy.CurrentValue
		cmd.Parameters.Add(FIELD_NOTES, SqlDbType.VarChar, 100)
		cmd.Parameters(FIELD_NOTES).Value = _notes.CurrentValue
		cmd.Parameters.Add(FIELD_SYSNOTES, SqlDbType.VarChar, 100)
		cmd.Parameters(FIELD_SYSNOTES).Value = _sysNotes.CurrentValue
	End Sub

	''' <summary>
	''' Only the key is sent, so the other fields' values have no effect on a delete.
	''' </summary>
	Private Sub InitDeleteParameters(ByVal cmd As SqlCommand)
		cmd.Parameters.Add(FIELD_SYSUSERID, SqlDbType.Int)
		cmd.Parameters(FIELD_SYSUSERID).Value = _sysUserId.CurrentValue
	End Sub
	#End Region

End Class
