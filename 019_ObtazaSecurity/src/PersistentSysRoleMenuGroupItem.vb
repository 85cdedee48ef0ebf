' Maps one row of the [SysRoleMenuGroupItem] table, keyed by role id, menu group number and menu
' group item number, onto typed DataField objects. The constructor registers every field in the
' inherited _fields collection and then seeds defaults, so validation and persistence see the same
' set. Populate fills fields from a reader and marks the row Unchanged; property setters record
' changes through DataStateChanged. Update uses the row state to choose an insert, update or
' delete stored procedure, validates before insert or update, and then resets the state so that a
' repeated call does nothing.
Imports System.Data.SqlClient
Imports Obtaza.Data.Core
Imports Obtaza.CodeBase

Public Class PersistentSysRoleMenuGroupItem
    Inherits BaseDataObject
    '
    'Declare constant for table and column names
    '
    Public Const TABLE_NAME As String = "[SysRoleMenuGroupItem]"
    '
    'Primary key fields
    '
    Public Const FIELD_SYSROLEID                As String = "SysRoleId"
    Public Const FIELD_SYSMENUGROUPNO           As String = "SysMenuGroupNo"
    Public Const FIELD_SYSMENUGROUPITEMNO       As String = "SysMenuGroupItemNo"

    '
    'Non-Primary key fields
    '
    Public Const FIELD_ADDEDBY                  As String = "AddedBy"
    Public Const FIELD_DATEADDED                As String = "DateAdded"

    ''' <summary>
    ''' The three key fields come first in the collection; ValidateField walks them in this
    ''' registration order, so errors are listed in this order too.
    ''' </summary>
    Protected _sysRoleId                  As New DataField(FIELD_SYSROLEID, GetType(Int32), True)
    Protected _sysMenuGroupNo             As New DataField(FIELD_SYSMENUGROUPNO, GetType(Int32), True)
    Protected _sysMenuGroupItemNo         As New DataField(FIELD_SYSMENUGROUPITEMNO, GetType(Int32), True)
    Protected _addedBy                    As New DataField(FIELD_ADDEDBY, GetType(String), False)
    Protected _dateAdded                  As New DataField(FIELD_DATEADDED, GetType(DateTime), False)

    ''' <summary>
    ''' Field registration must happen before SetDefaults so that every field already belongs to
    ''' _fields when its Nullable and MaxLength are set.
    ''' </summary>
    Public Sub New()
        InitializeDataFieldCollection()
        SetDefaults()
    End Sub

    '
    'Declare class public properties
    '
    Public Property SysRoleId() As Int32
        Get
            Return _sysRoleId.CurrentValue
        End Get
        Set(ByVal Value As Int32)
            ' DataStateChanged is raised only when the value actually differs, but IsDirty is set
            ' on every assignment, even when the same value is assigned again.
            If _sysRoleId.CurrentValue <> Value Then
                DataStateChanged(DataRowState.Modified, FIELD_SYSROLEID)
            End If
            _sysRoleId.CurrentValue = Value
            _sysRoleId.IsDirty = True
        End Set
    End Property
    Public Property SysMenuGroupNo() As Int32
        Get
            Return _sysMenuGroupNo.CurrentValue
        End Get
        Set(ByVal Value As Int32)
            If _sysMenuGroupNo.CurrentValue <> Value Then
                DataStateChanged(DataRowState.Modified, FIELD_SYSMENUGROUPNO)
            End If
            _sysMenuGroupNo.CurrentValue = Value
            _sysMenuGroupNo.IsDirty = True
        End Set
    End Property
    Public Property SysMenuGroupItemNo() As Int32
        Get
            Return _sysMenuGroupItemNo.CurrentValue
        End Get
        Set(ByVal Value As Int32)
            If _sysMenuGroupItemNo.CurrentValue <> Value Then
                DataStateChanged(DataRowState.Modified, FIELD_SYSMENUGROUPITEMNO)
            End If
            _sysMenuGroupItemNo.CurrentValue = Value
            _sysMenuGroupItemNo.IsDirty = True
        End Set
    End Property
    Public Property AddedBy() As String
        Get
            Return _addedBy.CurrentValue
        End Get
        Set(ByVal Value As String)
            If _addedBy.CurrentValue <> Value Then
                DataStateChanged(DataRowState.Modified, FIELD_ADDEDBY)
            End If
            _addedBy.CurrentValue = Value
            _addedBy.IsDirty = True
        End Set
    End Property
    Public Property DateAdded() As DateTime
        Get
            Return _dateAdded.CurrentValue
        End Get
        Set(ByVal Value As DateTime)
            If _dateAdded.CurrentValue <> Value Then
                DataStateChanged(DataRowState.Modified, FIELD_DATEADDED)
            End If
            _dateAdded.CurrentValue = Value
            _dateAdded.IsDirty = True
        End Set
    End Property

    ''' <summary>
    ''' Columns that come back as DBNull are skipped, so those fields keep whatever they held
    ''' before, which for a new object are the SetDefaults values, for example 0 or an empty string.
    ''' </summary>
    Protected Overrides Sub Populate(ByVal reader As SqlDataReader)
        ' CurrentValue and OriginalValue both take the database value, so after loading nothing
        ' looks changed and a later key edit can still find the stored row through OriginalValue.
        If Not IsDBNull(reader.Item(FIELD_SYSROLEID)) Then
            _sysRoleId.CurrentValue = reader.Item(FIELD_SYSROLEID)
            _sysRoleId.OriginalValue = reader.Item(FIELD_SYSROLEID)
        End If
        If Not IsDBNull(reader.Item(FIELD_SYSMENUGROUPNO)) Then
            _sysMenuGroupNo.CurrentValue = reader.Item(FIELD_SYSMENUGROUPNO)
            _sysMenuGroupNo.OriginalValue = reader.Item(FIELD_SYSMENUGROUPNO)
        End If
        If Not IsDBNull(reader.Item(FIELD_SYSMENUGROUPITEMNO)) Then
            _sysMenuGroupItemNo.CurrentValue = reader.Item(FIELD_SYSMENUGROUPITEMNO)
            _sysMenuGroupItemNo.OriginalValue = reader.Item(FIELD_SYSMENUGROUPITEMNO)
        End If
        If Not IsDBNull(reader.Item(FIELD_ADDEDBY)) Then
            _addedBy.CurrentValue = reader.Item(FIELD_ADDEDBY)
            _addedBy.OriginalValue = reader.Item(FIELD_ADDEDBY)
        End If
        If Not IsDBNull(reader.Item(FIELD_DATEADDED)) Then
            _dateAdded.CurrentValue = reader.Item(FIELD_DATEADDED)
            _dateAdded.OriginalValue = reader.Item(FIELD_DATEADDED)
        End If

        ' Marking the row Unchanged after loading makes an immediate Update a no-op instead of
        ' writing the loaded row back.
        _dataRowState = DataRowState.Unchanged

    End Sub
    Public Overrides Sub Update()
        ' Rows never added, edited or deleted skip the database round trip entirely.
        If _dataRowState = DataRowState.Unchanged Then Exit Sub
        'Prepare command for updating database
        Using cmd As New SqlCommand
            ' The command enlists in the connection's active transaction, so the write commits or
            ' rolls back with the caller's other work.
            cmd.Connection = _serverConnection.ActiveConnection
            cmd.CommandType = CommandType.StoredProcedure
            cmd.Transaction = _serverConnection.ActiveTransaction

            If _dataRowState = DataRowState.Added Then
                ValidateField()
                cmd.CommandText = "sysrolemenugroupitem_Insert"
                InitAddParameters(cmd)
            ElseIf _dataRowState = DataRowState.Modified Then
                ' Deletes skip validation because only the key values are sent.
                ValidateField()
                cmd.CommandText = "sysrolemenugroupitem_Update"
                InitUpdateParameters(cmd)
            ElseIf _dataRowState = DataRowState.Deleted Then
                cmd.CommandText = "sysrolemenugroupitem_DeleteByDbKey"
                InitDeleteParameters(cmd)
            End If

            cmd.ExecuteNonQuery()
        End Using
        ' After a successful write the original key values are brought up to date. For example, a
        ' row loaded with SysRoleId 5 and changed to 7 is updated using 5 as the key, and
        ' afterwards OriginalValue is 7 so a later update targets the new key. If ExecuteNonQuery
        ' throws, none of this runs and the state stays as it was.
        _dataRowState = DataRowState.Unchanged
        _sysRoleId.OriginalValue = _sysRoleId.CurrentValue
        _sysMenuGroupNo.OriginalValue = _sysMenuGroupNo.CurrentValue
        _sysMenuGroupItemNo.OriginalValue = _sysMenuGroupItemNo.CurrentValue
    End Sub
    ''' <summary>
    ''' Overridable hook through which derived classes can intercept or add fields as they are
    ''' registered.
    ''' </summary>
    Protected Overridable Sub OnAddingDataFieldToCollection(ByVal field As DataField)
        _fields.Add(field)
    End Sub

    Protected Sub InitializeDataFieldCollection()

        OnAddingDataFieldToCollection(_sysRoleId)
        OnAddingDataFieldToCollection(_sysMenuGroupNo)
        OnAddingDataFieldToCollection(_sysMenuGroupItemNo)
        OnAddingDataFieldToCollection(_addedBy)
        OnAddingDataFieldToCollection(_dateAdded)
    End Sub
    ''' <summary>
    ''' Checks every registered field and gathers all failures before throwing, so one
    ''' AvValidationException reports every problem at once. Non-nullable strings must not be blank
    ''' after trimming, non-nullable DateTime fields must not equal MyDateTime.MinValue, and any
    ''' string longer than its MaxLength is an overflow.
    ''' </summary>
    Protected Overridable Sub ValidateField()

        Dim _ecount As Boolean = False
        Dim _exceptionList As New List(Of AvDataException)
        For Each _field As DataField In _fields
            If Not _field.Nullable Then
                If _field.DataType Is GetType(String) Then
                    If _field.CurrentValue.ToString.Trim = String.Empty Then
                        _ecount = True
                        _exceptionList.Add(New AvMissingDataException(_field))
                    End If
                ElseIf _field.DataType Is GetType(DateTime) Then
                    If _field.CurrentValue = MyDateTime.MinValue Then
                        _ecount = True
                        _exceptionList.Add(New AvInvalidDataException(_field))
                    End If
                End If
            End If

            ' The length check applies whether or not the field is nullable. With MaxLength 30, a
            ' 31-character AddedBy adds an AvDataOverflowException here.
            If _field.DataType Is GetType(String) AndAlso _field.CurrentValue.ToString.Length > _field.MaxLength Then
                _ecount = True
                _exceptionList.Add(New AvDataOverflowException(_field))
            End If
        Next

        If _ecount Then Throw New AvValidationException("Update", TABLE_NAME, _exceptionList)
    End Sub

    ''' <summary>
    ''' Sets each field's current and original values to the same default, so a new object starts
    ''' with no recorded changes. Only the key fields are marked non-nullable here.
    ''' </summary>
    Private Sub SetDefaults()

        '
        'Populate the data fields with their default values
        '
        _sysRoleId.CurrentValue = 0
        _sysRoleId.OriginalValue = _sysRoleId.CurrentValue
        _sysRoleId.Nullable = False

        _sysMenuGroupNo.CurrentValue = 0
        _sysMenuGroupNo.OriginalValue = _sysMenuGroupNo.CurrentValue
        _sysMenuGroupNo.Nullable = False

        _sysMenuGroupItemNo.CurrentValue = 0
        _sysMenuGroupItemNo.OriginalValue = _sysMenuGroupItemNo.CurrentValue
        _sysMenuGroupItemNo.Nullable = False

        _addedBy.CurrentValue = String.Empty
        _addedBy.OriginalValue = _addedBy.CurrentValue
        ' Matches the VarChar size of 30 used for the AddedBy parameter in the insert and update
        ' commands.
        _addedBy.MaxLength = 30

        _dateAdded.CurrentValue = MyDateTime.MinValue
        _dateAdded.OriginalValue = _dateAdded.CurrentValue

    End Sub
    ''' <summary>
    ''' Insert sends current values for every column and registers a ReturnValue parameter to
    ''' receive the stored procedure's return code.
    ''' </summary>
    Private Sub InitAddParameters(ByVal cmd As SqlCommand)

        cmd.Parameters.Add(FIELD_SYSROLEID, SqlDbType.Int)
        cmd.Parameters(FIELD_SYSROLEID).Value = _sysRoleId.CurrentValue
        cmd.Parameters.Add(FIELD_SYSMENUGROUPNO, SqlDbType.Int)
        cmd.Parameters(FIELD_SYSMENUGROUPNO).Value = _sysMenuGroupNo.CurrentValue
        cmd.Parameters.Add(FIELD_SYSMENUGROUPITEMNO, SqlDbType.Int)
        cmd.Parameters(FIELD_SYSMENUGROUPITEMNO).Value = _sysMenuGroupItemNo.CurrentValue
        cmd.Parameters.Add(FIELD_ADDEDBY, SqlDbType.VarChar, 30)
        cmd.Parameters(FIELD_ADDEDBY).Value = _addedBy.CurrentValue
        cmd.Parameters.Add(FIELD_DATEADDED, SqlDbType.DateTime)
        cmd.Parameters(FIELD_DATEADDED).Value = _dateAdded.CurrentValue
        cmd.Parameters.Add("ReturnValue", SqlDbType.Int)
        cmd.Parameters("ReturnValue").Direction = ParameterDirection.ReturnValue

    End Sub

    ''' <summary>
    ''' The key parameters carry OriginalValue so the procedure can find the row as it was stored
    ''' even if the key properties were changed; non-key columns carry the new values.
    ''' </summary>
    Private Sub InitUpdateParameters(ByVal cmd As SqlCommand)

        cmd.Parameters.Add(FIELD_SYSROLEID, SqlDbType.Int)
        cmd.Parameters(FIELD_SYSROLEID).Value = _sysRoleId.OriginalValue
        cmd.Parameters.Add(FIELD_SYSMENUGROUPNO, SqlDbType.Int)
        cmd.Parameters(FIELD_SYSMENUGROUPNO).Value = _sysMenuGroupNo.OriginalValue
        cmd.Parameters.Add(FIELD_SYSMENUGROUPITEMNO, SqlDbType.Int)
        cmd.Parameters(FIELD_SYSMENUGROUPITEMNO).Value = _sysMenuGroupItemNo.OriginalValue
        cmd.Parameters.Add(FIELD_ADDEDBY, SqlDbType.VarChar, 30)
        cmd.Parameters(FIELD_ADDEDBY).Value = _addedBy.CurrentValue
        cmd.Parameters.Add(FIELD_DATEADDED, SqlDbType.DateTime)
        cmd.Parameters(FIELD_DATEADDED).Value = _dateAdded.CurrentValue

    End Sub
    ''' <summary>
    ''' The delete procedure is keyed only by the three key fields, taken from their current values.
    ''' </summary>
    Private Sub InitDeleteParameters(ByVal cmd As SqlCommand)

        cmd.Parameters.Add(FIELD_SYSROLEID, SqlDbType.Int)
        cmd.Parameters(FIELD_SYSROLEID).Value = _sysRoleId.CurrentValue
        cmd.Parameters.Add(FIELD_SYSMENUGROUPNO, SqlDbType.Int)
        cmd.Parameters(FIELD_SYSMENUGROUPNO).Value = _sysMenuGroupNo.CurrentValue
        cmd.Parameters.Add(FIELD_SYSMENUGROUPITEMNO, SqlDbType.Int)
        cmd.Parameters(FIELD_SYSMENUGROUPITEMNO).Value = _sysMenuGroupItemNo.CurrentValue

    End Sub
End Class
