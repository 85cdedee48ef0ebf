#Region " Imports "

Imports System
Imports System.Collections.Generic
Imports System.Data
Imports System.Data.SqlClient
Imports Obtaza.Data.Core
Imports Obtaza.CodeBase

#End Region


''' <summary>
''' Keeps one row of the SysCompany table as a set of DataField objects, each holding a current and
''' an original value. Property setters report changes through DataStateChanged, and Populate and
''' Update return the object to Unchanged. Update chooses an insert, update or delete stored
''' procedure from the row state.
''' </summary>
Public Class PersistentSysCompany
Inherits BaseDataObject

#Region " Events "

#End Region

#Region " Instancing "

#End Region

#Region " Private Members "

    ''' <summary>
    ''' Table name in brackets, used only as the table label of the validation exception that
    ''' ValidateField throws.
    ''' </summary>
    Public Const TABLE_NAME As String = "[SysCompany]"
	''' <summary>
	''' Each FIELD_ constant serves as the column name in Populate and as the SqlCommand parameter
	''' name, so renaming one changes both the reader lookup and the procedure argument.
	''' </summary>
	Public Const FIELD_SYSCOMPANYID As String = "SysCompanyID"
	Public Const FIELD_COMPANYNAME As String = "CompanyName"
	Public Const FIELD_PASSWORD As String = "Password"
	Public Const FIELD_ISENABLED As String = "IsEnabled"
	Public Const FIELD_ISCONFIGURED As String = "IsConfigured"
	Public Const FIELD_ADDRESSLINE1 As String = "AddressLine1"
	Public Const FIELD_ADDRESSLINE2 As String = "AddressLine2"
	Public Const FIELD_ADDRESSLINE3 As String = "AddressLine3"
	Public Const FIELD_ADDRESSLINE4 As String = "AddressLine4"
	Public Const FIELD_PHONENO As String = "PhoneNo"
	Public Const FIELD_FAXNO As String = "FaxNo"
	Public Const FIELD_EMAIL As String = "Email"
	Public Const FIELD_WEBURL As String = "WebUrl"
	Public Const FIELD_RECORDTIMESTAMP As String = "RecordTimeStamp"

	''' <summary>
	''' Each DataField joins its column name to a CLR type, and ValidateField uses that type to pick
	''' its checks. The instances are created once per object and later registered in _fields, so
	''' SetDefaults and the properties change the same objects that validation walks.
	''' </summary>
	Protected _sysCompanyID As New DataField(FIELD_SYSCOMPANYID, GetType(Int32), True)
	Protected _companyName As New DataField(FIELD_COMPANYNAME, GetType(String), False)
	Protected _password As New DataField(FIELD_PASSWORD, GetType(String), False)
	Protected _isEnabled As New DataField(FIELD_ISENABLED, GetType(Boolean), False)
	Protected _isConfigured As New DataField(FIELD_ISCONFIGURED, GetType(Boolean), False)
	Protected _addressLine1 As New DataField(FIELD_ADDRESSLINE1, GetType(String), False)
	Protected _addressLine2 As New DataField(FIELD_ADDRESSLINE2, GetType(String), False)
	Protected _addressLine3 As New DataField(FIELD_ADDRESSLINE3, GetType(String), False)
	Protected _addressLine4 As New DataField(FIELD_ADDRESSLINE4, GetType(String), False)
	Protected _phoneNo As New DataField(FIELD_PHONENO, GetType(String), False)
	Protected _faxNo As New DataField(FIELD_FAXNO, GetType(String), False)
	Protected _email As New DataField(FIELD_EMAIL, GetType(String), False)
	Protected _webUrl As New DataField(FIELD_WEBURL, GetType(String), False)
	Protected _recordTimeStamp As New DataField(FIELD_RECORDTIMESTAMP, GetType(DateTime), False)

#End Region

#Region " Construction "

    ''' <summary>
    ''' InitializeDataFieldCollection runs before SetDefaults. Both must finish before any Update,
    ''' because ValidateField walks _fields and reads the defaults and MaxLength values that
    ''' SetDefaults assigns.
    ''' </summary>
    Public Sub New()
        InitializeDataFieldCollection()
        SetDefaults()
    End Sub

#End Region

#Region " Properties "

    ''' <summary>
    ''' Key of the row. It is 0 until an insert returns the identity value, and Update then writes
    ''' that value back.
    ''' </summary>
    Public Property SysCompanyID() As Int32
        Get
            Return CInt(_sysCompanyID.CurrentValue)
        End Get

        Set(ByVal Value As Int32)
            ' DataStateChanged is called only when the new value differs from the current one.
            ' IsDirty is still set on every assignment, including one that repeats the same value.
            If _sysCompanyID.CurrentValue <> Value Then
                DataStateChanged(DataRowState.Modified, FIELD_SYSCOMPANYID)
            End If

            _sysCompanyID.CurrentValue = Value
            _sysCompanyID.IsDirty = True
        End Set
    End Property

    ''' <summary>
    ''' Validation treats this as a required string of at most 50 characters. An empty or
    ''' whitespace-only name stops Update with a validation exception.
    ''' </summary>
    Public Property CompanyName() As String
        Get
            Return CStr(_companyName.CurrentValue)
        End Get

        Set(ByVal Value As String)
            If _companyName.CurrentValue <> Value Then
                DataStateChanged(DataRowState.Modified, FIELD_COMPANYNAME)
            End If

            _companyName.CurrentValue = Value
            _companyName.IsDirty = True
        End Set
    End Property

    ''' <summary>
    ''' Capped at 30 characters by SetDefaults and by the VarChar(30) parameter. Both limits must
    ''' change together.
    ''' </summary>
    Public Property Password() As String
        Get
            Return CStr(_password.CurrentValue)
        End Get

        Set(ByVal Value As String)
            ' The comparison is done on the Object held in CurrentValue, so it follows Visual
            ' Basic late-bound rules rather than a typed String comparison.
            If _password.CurrentValue <> Value Then
                DataStateChanged(DataRowState.Modified, FIELD_PASSWORD)
            End If

            _password.CurrentValue = Value
            _password.IsDirty = True
        End Set
    End Property

    ''' <summary>
    ''' Required Boolean. ValidateField has no Boolean branch, so the only rule that applies here is
    ''' the False default from SetDefaults.
    ''' </summary>
    Public Property IsEnabled() As Boolean
        Get
            Return CBool(_isEnabled.CurrentValue)
        End Get

        Set(ByVal Value As Boolean)
            If _isEnabled.CurrentValue <> Value Then
                DataStateChanged(DataRowState.Modified, FIELD_ISENABLED)
            End If

            _isEnabled.CurrentValue = Value
            _isEnabled.IsDirty = True
        End Set
    End Property

    ''' <summary>
    ''' Same pattern as IsEnabled: defaults to False, and setting it to a different value reports
    ''' Modified.
    ''' </summary>
    Public Property IsConfigured() As Boolean
        Get
            Return CBool(_isConfigured.CurrentValue)
        End Get

        Set(ByVal Value As Boolean)
            If _isConfigured.CurrentValue <> Value Then
                DataStateChanged(DataRowState.Modified, FIELD_ISCONFIGURED)
            End If

            _isConfigured.CurrentValue = Value
            _isConfigured.IsDirty = True
        End Set
    End Property

    ''' <summary>
    ''' The four address lines, the phone, fax, email and web URL fields are optional strings of at
    ''' most 50 characters. Only their length is checked, and an empty string is allowed.
    ''' </summary>
    Public Property AddressLine1() As String
        Get
            Return CStr(_addressLine1.CurrentValue)
        End Get

        Set(ByVal Value As String)
            If _addressLine1.CurrentValue <> Value Then
                DataStateChanged(DataRowState.Modified, FIELD_ADDRESSLINE1)
            End If

            _addressLine1.CurrentValue = Value
            _addressLine1.IsDirty = True
        End Set
    End Property

    Public Property AddressLine2() As String
        Get
            Return CStr(_addressLine2.CurrentValue)
        End Get

        Set(ByVal Value As String)
            If _addressLine2.CurrentValue <> Value Then
                DataStateChanged(DataRowState.Modified, FIELD_ADDRESSLINE2)
            End If

            _addressLine2.CurrentValue = Value
            _addressLine2.IsDirty = True
        End Set
    End Property

    Public Property AddressLine3() As String
        Get
            Return CStr(_addressLine3.CurrentValue)
        End Get

        Set(ByVal Value As String)
            If _addressLine3.CurrentValue <> Value Then
                DataStateChanged(DataRowState.Modified, FIELD_ADDRESSLINE3)
            End If

            _addressLine3.CurrentValue = Value
            _addressLine3.IsDirty = True
        End Set
    End Property

    Public Property AddressLine4() As String
        Get
            Return CStr(_addressLine4.CurrentValue)
        End Get

        Set(ByVal Value As String)
            If _addressLine4.CurrentValue <> Value Then
                DataStateChanged(DataRowState.Modified, FIELD_ADDRESSLINE4)
            End If

            _addressLine4.CurrentValue = Value
            _addressLine4.IsDirty = True
        End Set
    End Property

    Public Property PhoneNo() As String
        Get
            Return CStr(_phoneNo.CurrentValue)
        End Get

        Set(ByVal Value As String)
            If _phoneNo.CurrentValue <> Value Then
                DataStateChanged(DataRowState.Modified, FIELD_PHONENO)
            End If

            _phoneNo.CurrentValue = Value
            _phoneNo.IsDirty = True
        End Set
    End Property

    Public Property FaxNo() As String
        Get
            Return CStr(_faxNo.CurrentValue)
        End Get

        Set(ByVal Value As String)
            If _faxNo.CurrentValue <> Value Then
                DataStateChanged(DataRowState.Modified, FIELD_FAXNO)
            End If

            _faxNo.CurrentValue = Value
            _faxNo.IsDirty = True
        End Set
    End Property

    Public Property Email() As String
        Get
            Return CStr(_email.CurrentValue)
        End Get

        Set(ByVal Value As String)
            If _email.CurrentValue <> Value Then
                DataStateChanged(DataRowState.Modified, FIELD_EMAIL)
            End If

            _email.CurrentValue = Value
            _email.IsDirty = True
        End Set
    End Property

    Public Property WebUrl() As String
        Get
            Return CStr(_webUrl.CurrentValue)
        End Get

        Set(ByVal Value As String)
            If _webUrl.CurrentValue <> Value Then
                DataStateChanged(DataRowState.Modified, FIELD_WEBURL)
            End If

            _webUrl.CurrentValue = Value
            _webUrl.IsDirty = True
        End Set
    End Property

    ''' <summary>
    ''' The insert sends DateTime.Now instead of this property's value, and the update sends no
    ''' timestamp at all. A value set here is kept in memory and is not written by Update.
    ''' </summary>
    Public Property RecordTimeStamp() As DateTime
        Get
            Return CDate(_recordTimeStamp.CurrentValue)
        End Get

        Set(ByVal Value As DateTime)
            ' For a new object the current value is the construction time from SetDefaults, so
            ' almost any later assignment counts as a change.
            If _recordTimeStamp.CurrentValue <> Value Then
                DataStateChanged(DataRowState.Modified, FIELD_RECORDTIMESTAMP)
            End If

            _recordTimeStamp.CurrentValue = Value
            _recordTimeStamp.IsDirty = True
        End Set
    End Property

#End Region

#Region " Methods "

	''' <summary>
	''' Copies one reader row into both CurrentValue and OriginalValue, so a freshly loaded object
	''' has nothing pending. A column that is DBNull is skipped, and its field keeps the value
	''' SetDefaults gave it. For example, a NULL Email column reads back as an empty string.
	''' </summary>
	Protected Overrides Sub Populate(reader As SqlDataReader)
		' Each column is looked up by name. The reader must therefore return every one of these
		' fourteen columns, even when their values are NULL.
		If Not IsDBNull(reader("SysCompanyID")) Then
			_sysCompanyID.CurrentValue = reader("SysCompanyID")
			_sysCompanyID.OriginalValue = reader("SysCompanyID")
		End If
		If Not IsDBNull(reader("CompanyName")) Then
			_companyName.CurrentValue = reader("CompanyName")
			_companyName.OriginalValue = reader("CompanyName")
		End If
		If Not IsDBNull(reader("Password")) Then
			_password.CurrentValue = reader("Password")
			_password.OriginalValue = reader("Password")
		End If
		If Not IsDBNull(reader("IsEnabled")) Then
			_isEnabled.CurrentValue = reader("IsEnabled")
			_isEnabled.OriginalValue = reader("IsEnabled")
		End If
		If Not IsDBNull(reader("IsConfigured")) Then
			_isConfigured.CurrentValue = reader("IsConfigured")
			_isConfigured.OriginalValue = reader("IsConfigured")
		End If
		If Not IsDBNull(reader("AddressLine1")) Then
			_addressLine1.CurrentValue = reader("AddressLine1")
			_addressLine1.OriginalValue = reader("AddressLine1")
		End If
		If Not IsDBNull(reader("AddressLine2")) Then
			_addressLine2.CurrentValue = reader("AddressLine2")
			_addressLine2.OriginalValue = reader("AddressLine2")
		End If
		If Not IsDBNull(reader("AddressLine3")) Then
			_addressLine3.CurrentValue = reader("AddressLine3")
			_addressLine3.OriginalValue = reader("AddressLine3")
		End If
		If Not IsDBNull(reader("AddressLine4")) Then
			_addressLine4.CurrentValue = reader("AddressLine4")
			_addressLine4.OriginalValue = reader("AddressLine4")
		End If
		If Not IsDBNull(reader("PhoneNo")) Then
			_phoneNo.CurrentValue = reader("PhoneNo")
			_phoneNo.OriginalValue = reader("PhoneNo")
		End If
		If Not IsDBNull(reader("FaxNo")) Then
			_faxNo.CurrentValue = reader("FaxNo")
			_faxNo.OriginalValue = reader("FaxNo")
		End If
		If Not IsDBNull(reader("Email")) Then
			_email.CurrentValue = reader("Email")
			_email.OriginalValue = reader("Email")
		End If
		If Not IsDBNull(reader("WebUrl")) Then
			_webUrl.CurrentValue = reader("WebUrl")
			_webUrl.OriginalValue = reader("WebUrl")
		End If
		If Not IsDBNull(reader("RecordTimeStamp")) Then
			_recordTimeStamp.CurrentValue = reader("RecordTimeStamp")
			_recordTimeStamp.OriginalValue = reader("RecordTimeStamp")
		End If
	
		' Marking the row Unchanged makes the next Update a no-op until a setter reports a real
		' change.
		_dataRowState = DataRowState.Unchanged
	End Sub

    ''' <summary>
    ''' Writes pending changes through stored procedures on the shared connection and transaction
    ''' held by _serverConnection. It returns at once when nothing has changed, and resets the state
    ''' to Unchanged only after the command runs without throwing.
    ''' </summary>
    Public Overrides Sub Update()
        ' A row that was loaded or saved and then not edited costs no database call.
        If _dataRowState = DataRowState.Unchanged Then
            Exit Sub
        End If

        Using cmd As New SqlCommand

            ' The command uses the active connection and the active transaction, so this write
            ' commits or rolls back together with the caller's other work.
            cmd.Connection = _serverConnection.ActiveConnection
            cmd.CommandType = CommandType.StoredProcedure
            cmd.Transaction = _serverConnection.ActiveTransaction

            If _dataRowState = DataRowState.Added Then
                ' Validation runs before the command text and parameters are set. A failing row
                ' throws here, and nothing is sent to the database.
                ValidateField()
                cmd.CommandText = "syscompany_Insert"
                InitAddParameters(cmd)
            ElseIf _dataRowState = DataRowState.Modified Then
                ValidateField()
                cmd.CommandText = "syscompany_Update"
                InitUpdateParameters(cmd)
            ElseIf _dataRowState = DataRowState.Deleted Then
                ' Deletes skip validation, because only the key is sent.
                cmd.CommandText = "syscompany_DeleteByDbKey"
                InitDeleteParameters(cmd)
            End If

            ' If this call throws, the method ends before the state reset below. The row keeps its
            ' Added, Modified or Deleted state, so a later Update sends the same command again.
            cmd.ExecuteNonQuery()

            ' The check reads _dataRowState again after execution. The state has not been reset
            ' yet at this point, so it still tells whether this was an insert.
            If _dataRowState = DataRowState.Added Then
                ' The insert procedure's return value is taken as the new key. Storing it in both
                ' the current and original values makes later updates and deletes target the
                ' inserted row.
                _sysCompanyID.CurrentValue = cmd.Parameters("ReturnValue").Value
                _sysCompanyID.OriginalValue = _sysCompanyID.CurrentValue
            End If
        End Using

        ' Reached only after a successful execution.
        _dataRowState = DataRowState.Unchanged
    End Sub

    ''' <summary>
    ''' Overridable hook through which every field passes on its way into _fields. An override that
    ''' does not add the field leaves it out of ValidateField.
    ''' </summary>
    Protected Overridable Sub OnAddingDataFieldToCollection(ByVal field As DataField)
        Me._fields.Add(field)
    End Sub

    ''' <summary>
    ''' Registers all fourteen fields, in column order, with the base class collection that
    ''' ValidateField loops over.
    ''' </summary>
    Protected Sub InitializeDataFieldCollection()
        OnAddingDataFieldToCollection(_sysCompanyID)
        OnAddingDataFieldToCollection(_companyName)
        OnAddingDataFieldToCollection(_password)
        OnAddingDataFieldToCollection(_isEnabled)
        OnAddingDataFieldToCollection(_isConfigured)
        OnAddingDataFieldToCollection(_addressLine1)
        OnAddingDataFieldToCollection(_addressLine2)
        OnAddingDataFieldToCollection(_addressLine3)
        OnAddingDataFieldToCollection(_addressLine4)
        OnAddingDataFieldToCollection(_phoneNo)
        OnAddingDataFieldToCollection(_faxNo)
        OnAddingDataFieldToCollection(_email)
        OnAddingDataFieldToCollection(_webUrl)
        OnAddingDataFieldToCollection(_recordTimeStamp)
    End Sub

    ''' <summary>
    ''' Checks every registered field and collects all failures before throwing, so the caller gets
    ''' one AvValidationException that lists every bad field, not just the first one.
    ''' </summary>
    Protected Overridable Sub ValidateField()
        Dim errorOccured As Boolean = False
        Dim errors As New List(Of AvDataException)

        For Each field As DataField In Me._fields
            ' Required-value checks apply only to fields with Nullable False. Only String and
            ' DateTime have a rule here. Int32 and Boolean fields pass whatever their value.
            If Not field.Nullable Then
                If field.DataType Is GetType(String) Then
                    ' Whitespace counts as missing. A CompanyName of three spaces trims to an
                    ' empty string and adds an AvMissingDataException.
                    If field.CurrentValue.ToString.Trim = String.Empty Then
                        errorOccured = True
                        errors.Add(New AvMissingDataException(field))
                    End If
                ElseIf field.DataType Is GetType(DateTime) Then
                    ' A required DateTime fails when it equals MyDateTime.MinValue. The
                    ' RecordTimeStamp default of DateTime.Now keeps a new object from failing this
                    ' check.
                    If field.CurrentValue = MyDateTime.MinValue Then
                        errorOccured = True
                        errors.Add(New AvInvalidDataException(field))
                    End If
                End If
            End If

            ' The length check applies to every string, nullable or not. A 51-character Email is
            ' longer than its MaxLength of 50 and adds an AvDataOverflowException, while a
            ' 50-character one passes.
            If field.DataType Is GetType(String) Then
                If field.CurrentValue.ToString.Length > field.MaxLength Then
                    errorOccured = True
                    errors.Add(New AvDataOverflowException(field))
                End If
            End If
        Next

        ' errorOccured is True exactly when the list holds at least one exception.
        If errorOccured Then
            Throw New AvValidationException("Update", TABLE_NAME, errors)
        End If
    End Sub

    ''' <summary>
    ''' Sets the starting value, nullability and maximum length of each field. Original values match
    ''' current ones, so a new object starts with no difference between them.
    ''' </summary>
    Private Sub SetDefaults()
		' 0 stands as the key until the insert returns the identity value. IsIdentity marks it as
		' a value the database supplies.
		_sysCompanyID.CurrentValue = 0
		_sysCompanyID.OriginalValue = _sysCompanyID.CurrentValue
		_sysCompanyID.Nullable = False
		_sysCompanyID.IsIdentity = True
		_companyName.CurrentValue = String.Empty
		_companyName.OriginalValue = _companyName.CurrentValue
		_companyName.Nullable = False
		' These MaxLength values are the limits that ValidateField enforces. They match the
		' VarChar sizes in the parameter builders, so a column resize must update both places.
		_companyName.MaxLength = 50
		_password.CurrentValue = String.Empty
		_password.OriginalValue = _password.CurrentValue
		_password.MaxLength = 30
		_isEnabled.CurrentValue = False
		_isEnabled.OriginalValue = _isEnabled.CurrentValue
		_isEnabled.Nullable = False
		_isConfigured.CurrentValue = False
		_isConfigured.OriginalValue = _isConfigured.CurrentValue
		_isConfigured.Nullable = False
		_addressLine1.CurrentValue = String.Empty
		_addressLine1.OriginalValue = _addressLine1.CurrentValue
		_addressLine1.MaxLength = 50
		_addressLine2.CurrentValue = String.Empty
		_addressLine2.OriginalValue = _addressLine2.CurrentValue
		_addressLine2.MaxLength = 50
		_addressLine3.CurrentValue = String.Empty
		_addressLine3.OriginalValue = _addressLine3.CurrentValue
		_addressLine3.MaxLength = 50
		_addressLine4.CurrentValue = String.Empty
		_addressLine4.OriginalValue = _addressLine4.CurrentValue
		_addressLine4.MaxLength = 50
		_phoneNo.CurrentValue = String.Empty
		_phoneNo.OriginalValue = _phoneNo.CurrentValue
		_phoneNo.MaxLength = 50
		_faxNo.CurrentValue = String.Empty
		_faxNo.OriginalValue = _faxNo.CurrentValue
		_faxNo.MaxLength = 50
		_email.CurrentValue = String.Empty
		_email.OriginalValue = _email.CurrentValue
		_email.MaxLength = 50
		_webUrl.CurrentValue = String.Empty
		_webUrl.OriginalValue = _webUrl.CurrentValue
		_webUrl.MaxLength = 50
		' A new object is stamped with its construction time. This keeps it valid under the
		' required-DateTime check even if the timestamp is never set.
		_recordTimeStamp.CurrentValue = DateTime.Now
		_recordTimeStamp.OriginalValue = _recordTimeStamp.CurrentValue
		_recordTimeStamp.Nullable = False
	End Sub

    ''' <summary>
    ''' Builds the insert arguments from the current values. The key is left out because the
    ''' database assigns it, and that key comes back through the ReturnValue parameter.
    ''' </summary>
    Private Sub InitAddParameters(ByVal cmd As SqlCommand)
		cmd.Parameters.Add(FIELD_COMPANYNAME, SqlDbType.VarChar, 50)
		cmd.Parameters(FIELD_COMPANYNAME).Value = _companyName.CurrentValue
		cmd.Parameters.Add(FIELD_PASSWORD, SqlDbType.VarChar, 30)
		cmd.Parameters(FIELD_PASSWORD).Value = _password.CurrentValue
		cmd.Parameters.Add(FIELD_ISENABLED, SqlDbType.Bit)
		cmd.Parameters(FIELD_ISENABLED).Value = _isEnabled.CurrentValue
		cmd.Parameters.Add(FIELD_ISCONFIGURED, SqlDbType.Bit)
		cmd.Parameters(FIELD_ISCONFIGURED).Value = _isConfigured.CurrentValue
		cmd.Parameters.Add(FIELD_ADDRESSLINE1, SqlDbType.VarChar, 50)
		cmd.Parameters(FIELD_ADDRESSLINE1).Value = _addressLine1.CurrentValue
		cmd.Parameters.Add(FIELD_ADDRESSLINE2, SqlDbType.VarChar, 50)
		cmd.Parameters(FIELD_ADDRESSLINE2).Value = _addressLine2.CurrentValue
		cmd.Parameters.Add(FIELD_ADDRESSLINE3, SqlDbType.VarChar, 50)
		cmd.Parameters(FIELD_ADDRESSLINE3).Value = _addressLine3.CurrentValue
		cmd.Parameters.Add(FIELD_ADDRESSLINE4, SqlDbType.VarChar, 50)
		cmd.Parameters(FIELD_ADDRESSLINE4).Value = _addressLine4.CurrentValue
		cmd.Parameters.Add(FIELD_PHONENO, SqlDbType.VarChar, 50)
		cmd.Parameters(FIELD_PHONENO).Value = _phoneNo.CurrentValue
		cmd.Parameters.Add(FIELD_FAXNO, SqlDbType.VarChar, 50)
		cmd.Parameters(FIELD_FAXNO).Value = _faxNo.CurrentValue
		cmd.Parameters.Add(FIELD_EMAIL, SqlDbType.VarChar, 50)
		cmd.Parameters(FIELD_EMAIL).Value = _email.CurrentValue
		cmd.Parameters.Add(FIELD_WEBURL, SqlDbType.VarChar, 50)
		cmd.Parameters(FIELD_WEBURL).Value = _webUrl.CurrentValue
		cmd.Parameters.Add(FIELD_RECORDTIMESTAMP, SqlDbType.DateTime)
		' The stored timestamp is the time of the insert call, not the value held in
		' _recordTimeStamp.
		cmd.Parameters(FIELD_RECORDTIMESTAMP).Value = DateTime.Now

		' Update reads this return-value parameter after ExecuteNonQuery to get the new key.
		cmd.Parameters.Add("ReturnValue", SqlDbType.Int)
		cmd.Parameters("ReturnValue").Direction = ParameterDirection.ReturnValue
    End Sub

    ''' <summary>
    ''' Sends the key plus the same twelve string and bit columns as the insert. The procedure is
    ''' expected to find the row by the SysCompanyID parameter.
    ''' </summary>
    Private Sub InitUpdateParameters(ByVal cmd As SqlCommand)
		cmd.Parameters.Add(FIELD_SYSCOMPANYID, SqlDbType.Int)
		' The current key value is sent. After a load or an insert it equals the original value.
		cmd.Parameters(FIELD_SYSCOMPANYID).Value = _sysCompanyID.CurrentValue
		cmd.Parameters.Add(FIELD_COMPANYNAME, SqlDbType.VarChar, 50)
		cmd.Parameters(FIELD_COMPANYNAME).Value = _companyName.CurrentValue
		cmd.Parameters.Add(FIELD_PASSWORD, SqlDbType.VarChar, 30)
		cmd.Parameters(FIELD_PASSWORD).Value = _password.CurrentValue
		cmd.Parameters.Add(FIELD_ISENABLED, SqlDbType.Bit)
		cmd.Parameters(FIELD_ISENABLED).Value = _isEnabled.CurrentValue
		cmd.Parameters.Add(FIELD_ISCONFIGURED, SqlDbType.Bit)
		cmd.Parameters(FIELD_ISCONFIGURED).Value = _isConfigured.CurrentValue
		cmd.Parameters.Add(FIELD_ADDRESSLINE1, SqlDbType.VarChar, 50)
		cmd.Parameters(FIELD_ADDRESSLINE1).Value = _addressLine1.CurrentValue
		cmd.Parameters.Add(FIELD_ADDRESSLINE2, SqlDbType.VarChar, 50)
		cmd.Parameters(FIELD_ADDRESSLINE2).Value = _addressLine2.CurrentValue
		cmd.Parameters.Add(FIELD_ADDRESSLINE3, SqlDbType.VarChar, 50)
		cmd.Parameters(FIELD_ADDRESSLINE3).Value = _addressLine3.CurrentValue
		cmd.Parameters.Add(FIELD_ADDRESSLINE4, SqlDbType.VarChar, 50)
		cmd.Parameters(FIELD_ADDRESSLINE4).Value = _addressLine4.CurrentValue
		cmd.Parameters.Add(FIELD_PHONENO, SqlDbType.VarChar, 50)
		cmd.Parameters(FIELD_PHONENO).Value = _phoneNo.CurrentValue
		cmd.Parameters.Add(FIELD_FAXNO, SqlDbType.VarChar, 50)
		cmd.Parameters(FIELD_FAXNO).Value = _faxNo.CurrentValue
		cmd.Parameters.Add(FIELD_EMAIL, SqlDbType.VarChar, 50)
		cmd.Parameters(FIELD_EMAIL).Value = _email.CurrentValue
		cmd.Parameters.Add(FIELD_WEBURL, SqlDbType.VarChar, 50)
		cmd.Parameters(FIELD_WEBURL).Value = _webUrl.CurrentValue
    End Sub

    ''' <summary>
    ''' Only the key is sent, so the delete depends on SysCompanyID alone and ignores the other
    ''' field values.
    ''' </summary>
    Private Sub InitDeleteParameters(ByVal cmd As SqlCommand)
		cmd.Parameters.Add(FIELD_SYSCOMPANYID, SqlDbType.Int)
		cmd.Parameters(FIELD_SYSCOMPANYID).Value = _sysCompanyID.CurrentValue
    End Sub

#End Region

End Class
