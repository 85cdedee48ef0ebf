' Represents one row of the [SysUserRole] table, which links a user id to a role id and carries a
' built-in flag, an added date, a login name and a record timestamp. Each column lives in a
' DataField that holds a current and an original value. The constructor registers the six fields
' in _fields and then applies defaults. Property setters record changes through DataStateChanged,
' and Populate fills the fields from a reader and marks the row unchanged. Update validates the
' row and then runs the insert, update or delete procedure chosen by the row state, inside the
' connection's active transaction.
Imports System
Imports Obtaza.Data.Core
Imports Obtaza.CodeBase


Public Class PersistentSysUserRole
    Inherits BaseDataObject
    
    Public Const TABLE_NAME As String = "[SysUserRole]"
    
    Public Const FIELD_SYSUSERID As String = "SysUserID"
    Public Const FIELD_SYSROLEID As String = "SysRoleID"
    Public Const FIELD_BUILTIN As String = "BuiltIn"
    Public Const FIELD_DATEADDED As String = "DateAdded"
    Public Const FIELD_LOGINNAME As String = "LoginName"
    Public Const FIELD_RECORDTIMESTAMP As String = "RecordTimeStamp"
    
    #Region " Private Field Declarations "
    ''' <summary>
    ''' SysUserID and SysRoleID are the only fields built with True as the third argument. Together
    ''' they form the key passed to the delete procedure, and their original values form the key
    ''' passed to the update procedure.
    ''' </summary>
    Protected _sysUserID As DataField = New DataField(FIELD_SYSUSERID, GetType(Integer),true)
    Protected _sysRoleID As DataField = New DataField(FIELD_SYSROLEID, GetType(Integer),true)
    Protected _builtIn As DataField = New DataField(FIELD_BUILTIN, GetType(Boolean),false)
    Protected _dateAdded As DataField = New DataField(FIELD_DATEADDED, GetType(DateTime),false)
    Protected _loginName As DataField = New DataField(FIELD_LOGINNAME, GetType(String),false)
    Protected _recordTimeStamp As DataField = New DataField(FIELD_RECORDTIMESTAMP, GetType(DateTime),false)
    #End Region
    
    Public Sub New() 
        MyBase.New()
        ' Fields must be in _fields before Update runs, because ValidateField walks only that
        ' collection.
        InitializeDataFieldCollection
        SetDefaults
    End Sub
    
    #Region  " Public Properties "
    
    
    Public Property SysUserID() As Integer 
        Get
            Return _sysUserID.CurrentValue
        End Get
        Set(Value As Integer)
            ' DataStateChanged fires only when the value really changes, but IsDirty is set even
            ' when the same value is assigned, so IsDirty can be true while the row state stays
            ' unchanged.
            If _sysUserID.CurrentValue <> Value Then
                 DataStateChanged(DataRowState.Modified, FIELD_SYSUSERID)
            End If
            
            _sysUserID.CurrentValue = value
            _sysUserID.IsDirty = true
        End Set
    End Property
    
    Public Property SysRoleID() As Integer 
        Get
            Return _sysRoleID.CurrentValue
        End Get
        Set(Value As Integer)
            If _sysRoleID.CurrentValue <> Value Then
                 DataStateChanged(DataRowState.Modified, FIELD_SYSROLEID)
            End If
            
            _sysRoleID.CurrentValue = value
            _sysRoleID.IsDirty = true
        End Set
    End Property
    
    Public Property BuiltIn() As Boolean 
        Get
            Return _builtIn.CurrentValue
        End Get
        Set(Value As Boolean)
            If _builtIn.CurrentValue <> Value Then
                 DataStateChanged(DataRowState.Modified, FIELD_BUILTIN)
            End If
            
            _builtIn.CurrentValue = value
            _builtIn.IsDirty = true
        End Set
    End Property
    
    Public Property DateAdded() As DateTime 
        Get
            Return _dateAdded.CurrentValue
        End Get
        Set(Value As DateTime)
            If _dateAdded.CurrentValue <> Value Then
                 DataStateChanged(DataRowState.Modified, FIELD_DATEADDED)
            End If
            
            _dateAdded.CurrentValue = value
            _dateAdded.IsDirty = true
        End Set
    End Property
    
    Public Property LoginName() As String 
        Get
            Return _loginName.CurrentValue
        End Get
        Set(Value As String)
            If _loginName.CurrentValue <> Value Then
                 DataStateChanged(DataRowState.Modified, FIELD_LOGINNAME)
            End If
            
            _loginName.CurrentValue = value
            _loginName.IsDirty = true
        End Set
    End Property
    
    Public Property RecordTimeStamp() As DateTime 
        Get
            Return _recordTimeStamp.CurrentValue
        End Get
        Set(Value As DateTime)
            If _recordTimeStamp.CurrentValue <> Value Then
                 DataStateChanged(DataRowState.Modified, FIELD_RECORDTIMESTAMP)
            End If
            
            _recordTimeStamp.CurrentValue = value
            _recordTimeStamp.IsDirty = true
        End Set
    End Property
    
    
    #End Region
    
    #Region  " Data Access Methods "
    
    Protected Overrides Sub Populate(reader As SqlClient.SqlDataReader) 
        ' Each non-null column is copied to both the current and the original value, so a freshly
        ' read row shows no pending change. A null column leaves the field at its previous value,
        ' which on a new object is the one set by SetDefaults. A column missing from the result
        ' set makes the reader's name lookup throw IndexOutOfRangeException.
        If Not IsDBNull(reader(FIELD_SYSUSERID)) Then
            _sysUserID.CurrentValue = reader(FIELD_SYSUSERID)
            _sysUserID.OriginalValue = reader(FIELD_SYSUSERID)
        End If
        If Not IsDBNull(reader(FIELD_SYSROLEID)) Then
            _sysRoleID.CurrentValue = reader(FIELD_SYSROLEID)
            _sysRoleID.OriginalValue = reader(FIELD_SYSROLEID)
        End If
        If Not IsDBNull(reader(FIELD_BUILTIN)) Then
            _builtIn.CurrentValue = reader(FIELD_BUILTIN)
            _builtIn.OriginalValue = reader(FIELD_BUILTIN)
        End If
        If Not IsDBNull(reader(FIELD_DATEADDED)) Then
            _dateAdded.CurrentValue = reader(FIELD_DATEADDED)
            _dateAdded.OriginalValue = reader(FIELD_DATEADDED)
        End If
        If Not IsDBNull(reader(FIELD_LOGINNAME)) Then
            _loginName.CurrentValue = reader(FIELD_LOGINNAME)
            _loginName.OriginalValue = reader(FIELD_LOGINNAME)
        End If
        If Not IsDBNull(reader(FIELD_RECORDTIMESTAMP)) Then
            _recordTimeStamp.CurrentValue = reader(FIELD_RECORDTIMESTAMP)
            _recordTimeStamp.OriginalValue = reader(FIELD_RECORDTIMESTAMP)
        End If
        ' Fields are written directly rather than through the properties, so DataStateChanged is
        ' not raised while loading. The state is reset here whatever it was before.
        _dataRowState = DataRowState.Unchanged
    End Sub
    
    
    Public Overrides Sub Update() 
        ' A row with no recorded change makes no database call.
        If _dataRowState = DataRowState.Unchanged Then
            Return
        End If
        
        Using cmd As New SqlClient.SqlCommand
            ' The command uses the shared connection and active transaction, so the write commits
            ' or rolls back together with the caller's other work. Using disposes only the
            ' command, not the connection.
            cmd.Connection  = DirectCast(_serverConnection.ActiveConnection, SqlClient.SqlConnection)
            cmd.CommandType = CommandType.StoredProcedure
            cmd.Transaction = _serverConnection.ActiveTransaction
            If _dataRowState = DataRowState.Added Then
                ' Validation runs before any parameters are built. A failing row throws
                ' AvValidationException with nothing sent, and its state stays Added or Modified.
                ValidateField
                cmd.CommandText = "sysuserrole_Insert"
                InitAddParameters(cmd)
            Else If _dataRowState = DataRowState.Modified Then
                ValidateField
                cmd.CommandText = "sysuserrole_Update"
                InitUpdateParameters(cmd)
            Else If _dataRowState = DataRowState.Deleted Then
                cmd.CommandText = "sysuserrole_DeleteByDbKey"
                InitDeleteParameters(cmd)
            End If
            cmd.ExecuteNonQuery
        End Using
        ' Reached only after ExecuteNonQuery succeeds. Copying the current keys into the original
        ' values matters because InitUpdateParameters sends the original keys. The other fields'
        ' original values are not refreshed here.
        _dataRowState = DataRowState.Unchanged
        _sysUserID.OriginalValue = _sysUserID.CurrentValue
        _sysRoleID.OriginalValue = _sysRoleID.CurrentValue
    End Sub
    
    #End Region
    
    #Region  " Collection Related Code "
    
    ''' <summary>
    ''' Overridable hook, so a subclass can filter or wrap fields as they register. Any field not
    ''' added to _fields is skipped by ValidateField.
    ''' </summary>
    Protected Overridable Sub OnAddingDataFieldToCollection(field As DataField) 
        _fields.Add(field)
    End Sub
    
    Protected Sub InitializeDataFieldCollection() 
        OnAddingDataFieldToCollection(_sysUserID)
        OnAddingDataFieldToCollection(_sysRoleID)
        OnAddingDataFieldToCollection(_builtIn)
        OnAddingDataFieldToCollection(_dateAdded)
        OnAddingDataFieldToCollection(_loginName)
        OnAddingDataFieldToCollection(_recordTimeStamp)
    End Sub
    
    #End Region
    
    #Region  " Validation Methods "
    
    
    Protected Overridable Sub ValidateField() 
        ' Verify that all rules specified in the business object are observed.
        ' If custom rules are required, override this method in the sub class.
        Dim ValidationError As Boolean = false
        ' Errors are gathered for every field before anything is thrown, so one
        ' AvValidationException reports all problems at once.
        Dim ExceptionList As List(Of AvDataException) = New List(Of AvDataException)
        For Each curField As DataField In _fields
            ' Only non-nullable String and DateTime fields are checked for presence, and Integer
            ' and Boolean fields always pass. For example, LoginName set to three spaces trims to
            ' empty and adds AvMissingDataException.
            If Not curField.Nullable Then
                If curField.DataType Is GetType(String) Then
                    If curField.CurrentValue.ToString.Trim = String.Empty Then
                        ValidationError = true
                        ExceptionList.Add(New AvMissingDataException(curField))
                    End If
                Else If curField.DataType Is GetType(DateTime) Then
                    If MyDateTime.IsMinValue(CDate(curField.CurrentValue)) then
                        ValidationError = true
                        ExceptionList.Add(New AvInvalidDataException(curField))
                    End If
                End If
            End If
            ' The length check applies to every String field, whether nullable or not. LoginName
            ' has MaxLength 30, so a 31-character name adds AvDataOverflowException, which matches
            ' the VarChar size of 30 used for its parameter.
            If (curField.DataType Is GetType(String)) AndAlso (curField.CurrentValue.ToString.Length > curField.MaxLength) Then
                ValidationError = true
                ExceptionList.Add(New AvDataOverflowException(curField))
            End If
        Next
        If ValidationError Then
            Throw New AvValidationException("Update", TABLE_NAME, ExceptionList)
        End If
    End Sub
    #End Region
    
    #Region  " Class Helper Functions "
    
    Private Sub SetDefaults() 
        ' Every field is made non-nullable, so ValidateField checks LoginName, DateAdded and
        ' RecordTimeStamp on each insert or update. Setting each original value equal to its
        ' current value means a new object starts with no difference between the two.
        _sysUserID.CurrentValue = 0
        _sysUserID.OriginalValue = _sysUserID.CurrentValue
        _sysUserID.Nullable = false
        _sysRoleID.CurrentValue = 0
        _sysRoleID.OriginalValue = _sysRoleID.CurrentValue
        _sysRoleID.Nullable = false
        _builtIn.CurrentValue = false
        _builtIn.OriginalValue = _builtIn.CurrentValue
        _builtIn.Nullable = false
        _dateAdded.CurrentValue = MyDateTime.MinValue
        _dateAdded.OriginalValue = _dateAdded.CurrentValue
        _dateAdded.Nullable = false
        _loginName.CurrentValue = String.Empty
        _loginName.OriginalValue = _loginName.CurrentValue
        _loginName.Nullable = false
        _loginName.MaxLength = 30
        ' The timestamp defaults to the moment the object is constructed.
        _recordTimeStamp.CurrentValue = DateTime.Now
        _recordTimeStamp.OriginalValue = _recordTimeStamp.CurrentValue
        _recordTimeStamp.Nullable = false
    End Sub
    
    
    Private Sub InitAddParameters(cmd As SqlClient.SqlCommand) 
        cmd.Parameters.Add(FIELD_SYSUSERID, SqlDbType.Int)
        cmd.Parameters(FIELD_SYSUSERID).Value = _sysUserID.CurrentValue
        cmd.Parameters.Add(FIELD_SYSROLEID, SqlDbType.Int)
        cmd.Parameters(FIELD_SYSROLEID).Value = _sysRoleID.CurrentValue
        cmd.Parameters.Add(FIELD_BUILTIN, SqlDbType.Bit)
        cmd.Parameters(FIELD_BUILTIN).Value = _builtIn.CurrentValue
        cmd.Parameters.Add(FIELD_DATEADDED, SqlDbType.DateTime)
        cmd.Parameters(FIELD_DATEADDED).Value = _dateAdded.CurrentValue
        cmd.Parameters.Add(FIELD_LOGINNAME, SqlDbType.VarChar, 30)
        cmd.Parameters(FIELD_LOGINNAME).Value = _loginName.CurrentValue
        cmd.Parameters.Add(FIELD_RECORDTIMESTAMP, SqlDbType.DateTime)
        ' The inserted timestamp is the time of this call, not the field's value.
        cmd.Parameters(FIELD_RECORDTIMESTAMP).Value = DateTime.Now
        ' Captures the procedure's return value, which nothing in this class reads back.
        cmd.Parameters.Add("ReturnValue", SqlDbType.Int)
        cmd.Parameters("ReturnValue").Direction = ParameterDirection.ReturnValue
    End Sub
    
    Private Sub InitUpdateParameters(cmd As SqlClient.SqlCommand) 
        ' Keys come from the original values, as last read by Populate or saved by Update, so they
        ' identify the stored row. Only BuiltIn, DateAdded and LoginName carry current values, and
        ' no timestamp is sent.
        cmd.Parameters.Add(FIELD_SYSUSERID, SqlDbType.Int)
        cmd.Parameters(FIELD_SYSUSERID).Value = _sysUserID.OriginalValue
        cmd.Parameters.Add(FIELD_SYSROLEID, SqlDbType.Int)
        cmd.Parameters(FIELD_SYSROLEID).Value = _sysRoleID.OriginalValue
        cmd.Parameters.Add(FIELD_BUILTIN, SqlDbType.Bit)
        cmd.Parameters(FIELD_BUILTIN).Value = _builtIn.CurrentValue
        cmd.Parameters.Add(FIELD_DATEADDED, SqlDbType.DateTime)
        cmd.Parameters(FIELD_DATEADDED).Value = _dateAdded.CurrentValue
        cmd.Parameters.Add(FIELD_LOGINNAME, SqlDbType.VarChar, 30)
        cmd.Parameters(FIELD_LOGINNAME).Value = _loginName.CurrentValue
    End Sub
    
    Private Sub InitDeleteParameters(cmd As SqlClient.SqlCommand) 
        ' Unlike the update, the delete identifies the row by the current key values.
        cmd.Parameters.Add(FIELD_SYSUSERID, SqlDbType.Int)
        cmd.Parameters(FIELD_SYSUSERID).Value = _sysUserID.CurrentValue
        cmd.Parameters.Add(FIELD_SYSROLEID, SqlDbType.Int)
        cmd.Parameters(FIELD_SYSROLEID).Value = _sysRoleID.CurrentValue
    End Sub
    
    #End Region
    
End Class
