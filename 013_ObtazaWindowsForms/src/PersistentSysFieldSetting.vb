' Maps one row of the SysFieldSetting table onto DataField objects that carry current and original
' values, nullability and length limits. The constructor registers the fields in the shared
' _fields collection and then applies defaults. Property setters mark the row modified, Populate
' fills it from a SqlDataReader and resets it to unchanged, and Update picks an insert, update or
' delete stored procedure from the row state. ValidateField runs before inserts and updates and
' walks the registered fields, so each field must be registered and given its limits before Update
' is called.
Imports Obtaza.Data.Core
Imports Obtaza.CodeBase
Imports System.Data.SqlClient

Public Class PersistentSysFieldSetting
    Inherits BaseDataObject

    ''' <summary>
    ''' Shadows lets these constants hide any same-named member inherited from BaseDataObject; the
    ''' column constants double as reader column names and stored procedure parameter names.
    ''' </summary>
    Public Shadows Const TABLE_NAME As String = "[SysFieldSetting]"
    Public Shadows Const FIELD_SYSFIELDSETTINGID As String = "SysFieldSettingID"
    Public Shadows Const FIELD_TABLENAME As String = "TableName"
    Public Shadows Const FIELD_FIELDNAME As String = "FieldName"
    Public Shadows Const FIELD_USERLABEL As String = "UserLabel"
    Public Shadows Const FIELD_PREFERREDWIDTH As String = "PreferredWidth"
    Public Shadows Const FIELD_VISIBLEINDEX As String = "VisibleIndex"
    Public Shadows Const FIELD_RECORDTIMESTAMP As String = "RecordTimeStamp"

    ''' <summary>
    ''' Each DataField gets its column name, CLR type and a third flag, and only the key field
    ''' passes True. Nullable and MaxLength are set later in SetDefaults.
    ''' </summary>
    Protected _sysFieldSettingID As DataField = New DataField( _
                FIELD_SYSFIELDSETTINGID, _
                GetType(System.Int64), _
                True)
    ''' <summary>
    ''' This _tableName is the DataField for the TableName column, not a table name for SQL; the
    ''' collection class keeps its own _tableName string.
    ''' </summary>
    Protected _tableName As DataField = New DataField( _
                FIELD_TABLENAME, _
                GetType(System.String), _
                False)
    Protected _fieldName As DataField = New DataField( _
                FIELD_FIELDNAME, _
                GetType(System.String), _
                False)
    Protected _userLabel As DataField = New DataField( _
                FIELD_USERLABEL, _
                GetType(System.String), _
                False)
    Protected _preferredWidth As DataField = New DataField( _
                FIELD_PREFERREDWIDTH, _
                GetType(System.Int32), _
                False)
    Protected _visibleIndex As DataField = New DataField( _
                FIELD_VISIBLEINDEX, _
                GetType(System.Int32), _
                False)
    Protected _recordTimeStamp As DataField = New DataField( _
                FIELD_RECORDTIMESTAMP, _
                GetType(System.DateTime), _
                False)


    ''' <summary>
    ''' Field initializers have already created the DataFields when this body runs, so they can be
    ''' registered. Registration comes before defaults, and both must happen before ValidateField,
    ''' which walks _fields and reads Nullable and MaxLength.
    ''' </summary>
    Public Sub New()
        MyBase.new()
        InitializeDataFieldCollection()
        SetDefaults()
    End Sub

    Public Property SysFieldSettingID() As System.Int64
        Get
            Return _sysFieldSettingID.CurrentValue
        End Get
        Set(ByVal Value As System.Int64)
            ' DataStateChanged is raised only when the value differs, but IsDirty is set on every
            ' assignment, so assigning the value a field already holds marks it dirty without
            ' reporting a modification. The other setters follow the same pattern.
            If _sysFieldSettingID.CurrentValue<> Value Then
                DataStateChanged(DataRowState.Modified, FIELD_SYSFIELDSETTINGID)
            End If
            _sysFieldSettingID.CurrentValue = Value
            _sysFieldSettingID.IsDirty = True
        End Set
    End Property
    Public Property TableName() As System.String
        Get
            Return _tableName.CurrentValue
        End Get
        Set(ByVal Value As System.String)
            If _tableName.CurrentValue<> Value Then
                DataStateChanged(DataRowState.Modified, FIELD_TABLENAME)
            End If
            _tableName.CurrentValue = Value
            _tableName.IsDirty = True
        End Set
    End Property
    Public Property FieldName() As System.String
        Get
            Return _fieldName.CurrentValue
        End Get
        Set(ByVal Value As System.String)
            If _fieldName.CurrentValue<> Value Then
                DataStateChanged(DataRowState.Modified, FIELD_FIELDNAME)
            End If
            _fieldName.CurrentValue = Value
            _fieldName.IsDirty = True
        End Set
    End Property
    Public Property UserLabel() As System.String
        Get
            Return _userLabel.CurrentValue
        End Get
        Set(ByVal Value As System.String)
            If _userLabel.CurrentValue<> Value Then
                DataStateChanged(DataRowState.Modified, FIELD_USERLABEL)
            End If
            _userLabel.CurrentValue = Value
            _userLabel.IsDirty = True
        End Set
    End Property
    Public Property PreferredWidth() As System.Int32
        Get
            Return _preferredWidth.CurrentValue
        End Get
        Set(ByVal Value As System.Int32)
            If _preferredWidth.CurrentValue<> Value Then
                DataStateChanged(DataRowState.Modified, FIELD_PREFERREDWIDTH)
            End If
            _preferredWidth.CurrentValue = Value
            _preferredWidth.IsDirty = True
        End Set
    End Property
    Public Property VisibleIndex() As System.Int32
        Get
            Return _visibleIndex.CurrentValue
        End Get
        Set(ByVal Value As System.Int32)
            If _visibleIndex.CurrentValue<> Value Then
                DataStateChanged(DataRowState.Modified, FIELD_VISIBLEINDEX)
            End If
            _visibleIndex.CurrentValue = Value
            _visibleIndex.IsDirty = True
        End Set
    End Property
    Public Property RecordTimeStamp() As System.DateTime
        Get
            Return _recordTimeStamp.CurrentValue
        End Get
        Set(ByVal Value As System.DateTime)
            If _recordTimeStamp.CurrentValue<> Value Then
                DataStateChanged(DataRowState.Modified, FIELD_RECORDTIMESTAMP)
            End If
            _recordTimeStamp.CurrentValue = Value
            _recordTimeStamp.IsDirty = True
        End Set
    End Property

    ''' <summary>
    ''' Columns that come back as DBNull are skipped, so those fields keep whatever they held
    ''' before, which is the defaults for a fresh object. Current and original values get the same
    ''' reader value, leaving nothing pending, and the row state is reset to Unchanged at the end.
    ''' </summary>
    Protected Overrides Sub Populate(ByVal reader As SqlDataReader)
        If Not IsDBNull(reader.Item(FIELD_SYSFIELDSETTINGID)) Then
		    _sysFieldSettingID.CurrentValue = reader.Item(FIELD_SYSFIELDSETTINGID)
		    _sysFieldSettingID.OriginalValue = reader.Item(FIELD_SYSFIELDSETTINGID)
        End If

        If Not IsDBNull(reader.Item(FIELD_TABLENAME)) Then
		    _tableName.CurrentValue = reader.Item(FIELD_TABLENAME)
		    _tableName.OriginalValue = reader.Item(FIELD_TABLENAME)
        End If

        If Not IsDBNull(reader.Item(FIELD_FIELDNAME)) Then
		    _fieldName.CurrentValue = reader.Item(FIELD_FIELDNAME)
		    _fieldName.OriginalValue = reader.Item(FIELD_FIELDNAME)
        End If

        If Not IsDBNull(reader.Item(FIELD_USERLABEL)) Then
		    _userLabel.CurrentValue = reader.Item(FIELD_USERLABEL)
		    _userLabel.OriginalValue = reader.Item(FIELD_USERLABEL)
        End If

        If Not IsDBNull(reader.Item(FIELD_PREFERREDWIDTH)) Then
		    _preferredWidth.CurrentValue = reader.Item(FIELD_PREFERREDWIDTH)
		    _preferredWidth.OriginalValue = reader.Item(FIELD_PREFERREDWIDTH)
        End If

        If Not IsDBNull(reader.Item(FIELD_VISIBLEINDEX)) Then
		    _visibleIndex.CurrentValue = reader.Item(FIELD_VISIBLEINDEX)
		    _visibleIndex.OriginalValue = reader.Item(FIELD_VISIBLEINDEX)
        End If

        If Not IsDBNull(reader.Item(FIELD_RECORDTIMESTAMP)) Then
		    _recordTimeStamp.CurrentValue = reader.Item(FIELD_RECORDTIMESTAMP)
		    _recordTimeStamp.OriginalValue = reader.Item(FIELD_RECORDTIMESTAMP)
        End If

        _dataRowState = DataRowState.Unchanged
    End Sub

    Public Overrides Sub Update()
        If _dataRowState = DataRowState.Unchanged Then
            'No need to do anything.
            Exit Sub
        End If

        ' The command runs on the connection's active transaction, so commit or rollback is left
        ' to the caller. Only Added and Modified rows are validated; a Deleted row needs nothing
        ' but its key.
        Using cmd As SqlCommand = New SqlCommand()
            cmd.Connection = _serverConnection.ActiveConnection
            cmd.CommandType = CommandType.StoredProcedure
            cmd.Transaction = _serverConnection.ActiveTransaction
            If _dataRowState = DataRowState.Added Then
                ValidateField()
                cmd.CommandText = "sysfieldsetting_Insert"
                InitAddParameters(cmd)
            ElseIf _dataRowState = DataRowState.Modified Then
                ValidateField()
                cmd.CommandText = "sysfieldsetting_Update"
                InitUpdateParameters(cmd)
            ElseIf _dataRowState = DataRowState.Deleted Then
                cmd.CommandText = "sysfieldsetting_DeleteByDbKey"
                InitDeleteParameters(cmd)
            End If
            ' If ExecuteNonQuery throws, the reset to Unchanged below is never reached, so the row
            ' keeps its Added, Modified or Deleted state and the call can be repeated.
            Dim recCnt As Integer = cmd.ExecuteNonQuery()
            If _dataRowState = DataRowState.Added Then
                ' The insert procedure's return value becomes the new key. It comes back as a
                ' 32-bit Int and is widened with CLng, so a return of 42 becomes the Int64 key 42.
                ' The original value is set to match, so the key does not count as a pending
                ' change.
                _sysFieldSettingID.CurrentValue = CLng(cmd.Parameters("ReturnValue").Value)
                _sysFieldSettingID.OriginalValue = _sysFieldSettingID.CurrentValue
            End If
        End Using
        ' Reached for every handled state, including Deleted, so a deleted row also ends up
        ' Unchanged after the call.
        _dataRowState = DataRowState.Unchanged
    End Sub

    ''' <summary>
    ''' Every field goes through this overridable hook, so a subclass can see or change what is
    ''' registered in _fields; the base behaviour is a plain add.
    ''' </summary>
    Protected Overridable Sub OnAddingDataFieldToCollection(ByVal field As DataField)
        'Pass through to abstract parent collection of fields
        _fields.Add(field)
    End Sub

    '- This procedure initializes the DataField collection.
    Protected Sub InitializeDataFieldCollection()

        'Add the individual data fields to the collection
        OnAddingDataFieldToCollection(_sysFieldSettingID)
        ' The registration order here is the order in which ValidateField checks fields and lists
        ' their errors.
        OnAddingDataFieldToCollection(_tableName)
        OnAddingDataFieldToCollection(_fieldName)
        OnAddingDataFieldToCollection(_userLabel)
        OnAddingDataFieldToCollection(_preferredWidth)
        OnAddingDataFieldToCollection(_visibleIndex)
        OnAddingDataFieldToCollection(_recordTimeStamp)

    End Sub

    ''' <summary>
    ''' All violations are collected before anything is thrown, so one AvValidationException lists
    ''' every failing field. Non-nullable strings fail when they are empty after trimming, for
    ''' example a TableName of three spaces. Non-nullable DateTimes fail when MyDateTime.IsMinValue
    ''' says so. Other types, including the key and the integer fields, are not checked.
    ''' </summary>
    Protected Overridable Sub ValidateField()
        Dim hasError As Boolean = False
        Dim errList As New List(Of AvDataException)
        For Each field As DataField In _fields
            If field.Nullable = False Then
                If field.DataType Is GetType(System.String) Then
                    If field.CurrentValue.ToString.Trim = String.Empty Then
                        hasError = True
                        errList.Add(New AvMissingDataException(field))
                    End If
                ElseIf field.DataType Is GetType(System.DateTime) Then
                    If MyDateTime.IsMinValue(field.CurrentValue) Then
                        hasError = True
                        errList.Add(New AvInvalidDataException(field))
                    End If
                End If
            End If

            ' The length check runs for strings whether or not they are nullable and compares the
            ' untrimmed value. With MaxLength 50 from SetDefaults, a UserLabel of 51 characters
            ' adds an AvDataOverflowException.
            If field.DataType Is GetType(System.String) Then 'Check Aginst max Length
                If field.CurrentValue.ToString.Length > field.MaxLength Then
                    hasError = True
                    errList.Add(New AvDataOverflowException(field))
                End If
            End If
        Next field

        If hasError Then
            Throw New AvValidationException("Update", _
                    PersistentSysFieldSetting.TABLE_NAME, errList)
        End If
    End Sub

    '- This procedure sets the default values for every field in the object
    Private Sub SetDefaults()

        ' Original values are set equal to the current ones, so a fresh object starts with no
        ' difference between them. The string MaxLength values match the VarChar sizes used in the
        ' parameter builders below.
        _sysFieldSettingID.CurrentValue = Nothing
        _sysFieldSettingID.OriginalValue = _sysFieldSettingID.CurrentValue
        _sysFieldSettingID.Nullable = False


        _tableName.CurrentValue = String.Empty
        _tableName.OriginalValue = _tableName.CurrentValue
        _tableName.Nullable = False
        _tableName.MaxLength = 30


        _fieldName.CurrentValue = String.Empty
        _fieldName.OriginalValue = _fieldName.CurrentValue
        _fieldName.Nullable = False
        _fieldName.MaxLength = 30


        _userLabel.CurrentValue = String.Empty
        _userLabel.OriginalValue = _userLabel.CurrentValue
        _userLabel.Nullable = False
        _userLabel.MaxLength = 50


        _preferredWidth.CurrentValue = 0
        _preferredWidth.OriginalValue = _preferredWidth.CurrentValue
        _preferredWidth.Nullable = False


        _visibleIndex.CurrentValue = 0
        _visibleIndex.OriginalValue = _visibleIndex.CurrentValue
        _visibleIndex.Nullable = False


        ' Defaulting the timestamp to the current time keeps a new object from failing the
        ' DateTime check in ValidateField.
        _recordTimeStamp.CurrentValue = System.DateTime.Now
        _recordTimeStamp.OriginalValue = _recordTimeStamp.CurrentValue
        _recordTimeStamp.Nullable = False

    End Sub

    ''' <summary>
    ''' The key is sent even on insert, but the new key is read from the ReturnValue parameter after
    ''' execution. The timestamp parameter takes DateTime.Now at the moment of the call, not the
    ''' field's current value.
    ''' </summary>
    Private Sub InitAddParameters(ByVal cmd As SqlCommand)

        cmd.Parameters.Add(FIELD_SYSFIELDSETTINGID, SqlDbType.BigInt)
        cmd.Parameters(FIELD_SYSFIELDSETTINGID).Value = _
            _sysFieldSettingID.CurrentValue

        cmd.Parameters.Add(FIELD_TABLENAME, SqlDbType.VarChar, 30)
        cmd.Parameters(FIELD_TABLENAME).Value = _
            _tableName.CurrentValue

        cmd.Parameters.Add(FIELD_FIELDNAME, SqlDbType.VarChar, 30)
        cmd.Parameters(FIELD_FIELDNAME).Value = _
            _fieldName.CurrentValue

        cmd.Parameters.Add(FIELD_USERLABEL, SqlDbType.VarChar, 50)
        cmd.Parameters(FIELD_USERLABEL).Value = _
            _userLabel.CurrentValue

        cmd.Parameters.Add(FIELD_PREFERREDWIDTH, SqlDbType.Int)
        cmd.Parameters(FIELD_PREFERREDWIDTH).Value = _
            _preferredWidth.CurrentValue

        cmd.Parameters.Add(FIELD_VISIBLEINDEX, SqlDbType.Int)
        cmd.Parameters(FIELD_VISIBLEINDEX).Value = _
            _visibleIndex.CurrentValue

        cmd.Parameters.Add(FIELD_RECORDTIMESTAMP, SqlDbType.DateTime)
        cmd.Parameters(FIELD_RECORDTIMESTAMP).Value = _
            System.DateTime.Now

        'Add return value to get the db key
        cmd.Parameters.Add("ReturnValue", SqlDbType.Int)
        cmd.Parameters("ReturnValue").Direction = ParameterDirection.ReturnValue

    End Sub

    ''' <summary>
    ''' Sends the key plus the five editable columns; unlike the insert, no timestamp parameter is
    ''' added.
    ''' </summary>
    Private Sub InitUpdateParameters(ByVal cmd As SqlCommand)

        cmd.Parameters.Add(FIELD_SYSFIELDSETTINGID, SqlDbType.BigInt)
        cmd.Parameters(FIELD_SYSFIELDSETTINGID).Value = _
            _sysFieldSettingID.CurrentValue

        cmd.Parameters.Add(FIELD_TABLENAME, SqlDbType.VarChar, 30)
        cmd.Parameters(FIELD_TABLENAME).Value = _
            _tableName.CurrentValue

        cmd.Parameters.Add(FIELD_FIELDNAME, SqlDbType.VarChar, 30)
        cmd.Parameters(FIELD_FIELDNAME).Value = _
            _fieldName.CurrentValue

        cmd.Parameters.Add(FIELD_USERLABEL, SqlDbType.VarChar, 50)
        cmd.Parameters(FIELD_USERLABEL).Value = _
            _userLabel.CurrentValue

        cmd.Parameters.Add(FIELD_PREFERREDWIDTH, SqlDbType.Int)
        cmd.Parameters(FIELD_PREFERREDWIDTH).Value = _
            _preferredWidth.CurrentValue

        cmd.Parameters.Add(FIELD_VISIBLEINDEX, SqlDbType.Int)
        cmd.Parameters(FIELD_VISIBLEINDEX).Value = _
            _visibleIndex.CurrentValue

    End Sub

    ''' <summary>
    ''' A delete needs only the key, taken from its current value.
    ''' </summary>
    Private Sub InitDeleteParameters(ByVal cmd As SqlCommand)

        cmd.Parameters.Add(FIELD_SYSFIELDSETTINGID, SqlDbType.BigInt)
        cmd.Parameters(FIELD_SYSFIELDSETTINGID).Value = _
            _sysFieldSettingID.CurrentValue

    End Sub

End Class
