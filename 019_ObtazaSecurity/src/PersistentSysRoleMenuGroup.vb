' Maps one row of the SysRoleMenuGroup table, keyed by a role id and a menu group number, to an
' object whose four DataField members each hold a current and an original value, and adds a
' generic collection that loads and deletes such rows. Setters report a Modified state to the base
' class only when the value really changes, while Populate fills the fields from a reader and
' marks the object Unchanged. Update reads that state to pick the insert, update or delete stored
' procedure, validating first for insert and update, and runs it on the base class's active
' connection and transaction. The collection loads rows through a stored procedure, or through a
' text query when a default order is set, and gives each new item its server.
Option Explicit On


Imports Obtaza.Data.Core
Imports Obtaza.CodeBase
Imports System.Data.SqlClient

Public Class PersistentSysRoleMenuGroup
    Inherits BaseDataObject
    Public Const TABLE_NAME As String = "[SysRoleMenuGroup]"
    Public Const FIELD_SYSROLEID As String = "SysRoleId"
    Public Const FIELD_SYSMENUGROUPNO As String = "SysMenuGroupNo"
    Public Const FIELD_ADDEDBY As String = "AddedBy"
    Public Const FIELD_DATEADDED As String = "DateAdded"

#Region "Declarations"
    ''' <summary>
    ''' The two Integer fields form the composite key that every stored procedure receives;
    ''' SetDefaults later sets Nullable to False on all four fields.
    ''' </summary>
    Protected _sysRoleId As New DataField(FIELD_SYSROLEID, GetType(Integer), True)
    Protected _sysMenuGroupNo As New DataField(FIELD_SYSMENUGROUPNO, GetType(Integer), True)
    Protected _addedBy As New DataField(FIELD_ADDEDBY, GetType(String), False)
    Protected _dateAdded As New DataField(FIELD_DATEADDED, GetType(Date), False)
#End Region

    Public Sub New()
        MyBase.New()
        ' Fields must be in the base _fields list before ValidateField walks it, and SetDefaults
        ' runs next so that each field starts with matching current and original values.
        InitializeDataFieldCollection()
        SetDefaults()
    End Sub

    Public Property SysRoleId() As Integer
        Get
            Return CInt(_sysRoleId.CurrentValue)
        End Get
        Set(ByVal Value As Integer)
            ' The late-bound compare reports Modified only on a real change, but IsDirty is set
            ' either way: assigning 5 when the value is already 5 marks the field dirty without
            ' changing the row state.
            If _sysRoleId.CurrentValue <> Value Then DataStateChanged(DataRowState.Modified, FIELD_SYSROLEID)
            _sysRoleId.CurrentValue = Value
            _sysRoleId.IsDirty = True
        End Set
    End Property

    Public Property SysMenuGroupNo() As Integer
        Get
            Return CInt(_sysMenuGroupNo.CurrentValue)
        End Get
        Set(ByVal Value As Integer)
            If _sysMenuGroupNo.CurrentValue <> Value Then DataStateChanged(DataRowState.Modified, FIELD_SYSMENUGROUPNO)
            _sysMenuGroupNo.CurrentValue = Value
            _sysMenuGroupNo.IsDirty = True
        End Set
    End Property

    Public Property AddedBy() As String
        Get
            Return CStr(_addedBy.CurrentValue)
        End Get
        Set(ByVal Value As String)
            If _addedBy.CurrentValue <> Value Then DataStateChanged(DataRowState.Modified, FIELD_ADDEDBY)
            _addedBy.CurrentValue = Value
            _addedBy.IsDirty = True
        End Set
    End Property

    Public Property DateAdded() As Date
        Get
            Return CDate(_dateAdded.CurrentValue)
        End Get
        Set(ByVal Value As Date)
            If _dateAdded.CurrentValue <> Value Then DataStateChanged(DataRowState.Modified, FIELD_DATEADDED)
            _dateAdded.CurrentValue = Value
            _dateAdded.IsDirty = True
        End Set
    End Property

    ''' <summary>
    ''' A DBNull column is skipped, so that field keeps its SetDefaults value (0, empty string or
    ''' MyDateTime.MinValue) as both current and original.
    ''' </summary>
    Protected Overrides Sub Populate(ByVal reader As System.Data.SqlClient.SqlDataReader)
        If (Not IsDBNull(reader.Item(FIELD_SYSROLEID))) Then
            _sysRoleId.CurrentValue = reader.Item(FIELD_SYSROLEID)
            _sysRoleId.OriginalValue = reader.Item(FIELD_SYSROLEID)
        End If

        If (Not IsDBNull(reader.Item(FIELD_SYSMENUGROUPNO))) Then
            _sysMenuGroupNo.CurrentValue = reader.Item(FIELD_SYSMENUGROUPNO)
            _sysMenuGroupNo.OriginalValue = reader.Item(FIELD_SYSMENUGROUPNO)
        End If

        If (Not IsDBNull(reader.Item(FIELD_ADDEDBY))) Then
            _addedBy.CurrentValue = reader.Item(FIELD_ADDEDBY)
            _addedBy.OriginalValue = reader.Item(FIELD_ADDEDBY)
        End If

        If (Not IsDBNull(reader.Item(FIELD_DATEADDED))) Then
            _dateAdded.CurrentValue = reader.Item(FIELD_DATEADDED)
            _dateAdded.OriginalValue = reader.Item(FIELD_DATEADDED)
        End If

        ' Setting the state directly rather than through DataStateChanged keeps a freshly loaded
        ' row from counting as edited.
        _dataRowState = DataRowState.Unchanged
    End Sub

    Public Overrides Sub Update()
        ' An Unchanged row makes no database round trip.
        If (_dataRowState = DataRowState.Unchanged) Then
            Exit Sub
        End If

        Using cmd As New SqlCommand
            ' Taking the connection and transaction from _serverConnection lets this save join
            ' whatever transaction the caller has open.
            cmd.Connection = CType(_serverConnection.ActiveConnection, SqlConnection)
            cmd.CommandType = CommandType.StoredProcedure
            cmd.Transaction = _serverConnection.ActiveTransaction

            ' Inserts and updates are validated before anything is sent, and ValidateField throws
            ' on failure, so an invalid row never reaches the database; deletes skip validation.
            If (_dataRowState = DataRowState.Added) Then
                ValidateField()
                cmd.CommandText = "sysrolemenugroup_Insert"
                InitAddParameters(cmd)
            ElseIf (_dataRowState = DataRowState.Modified) Then
                ValidateField()
                cmd.CommandText = "sysrolemenugroup_Update"
                InitUpdateParameters(cmd)
            ElseIf (_dataRowState = DataRowState.Deleted) Then
                cmd.CommandText = "sysrolemenugroup_DeleteByDbKey"
                InitDeleteParameters(cmd)
            End If

            cmd.ExecuteNonQuery()
        End Using

        ' Once the command succeeds, the key originals catch up with the current values, so a
        ' later update targets the row under its new key. Example: SysRoleId changed from 3 to 4
        ' is saved with original 3, and afterwards the original is 4.
        _dataRowState = DataRowState.Unchanged
        _sysRoleId.OriginalValue = _sysRoleId.CurrentValue
        _sysMenuGroupNo.OriginalValue = _sysMenuGroupNo.CurrentValue
    End Sub

#Region "Collection Manipulation"
    ''' <summary>
    ''' Overridable hook through which each field enters the base collection, so a subclass can
    ''' intercept the registration.
    ''' </summary>
    Protected Overridable Sub OnAddingDataFieldToCollection(ByVal field As DataField)
        MyBase._fields.Add(field)
    End Sub

    'Initialize the fields collection with the DataField objects
    Protected Sub InitializeDataFieldCollection()
        OnAddingDataFieldToCollection(_sysRoleId)
        OnAddingDataFieldToCollection(_sysMenuGroupNo)
        OnAddingDataFieldToCollection(_addedBy)
        OnAddingDataFieldToCollection(_dateAdded)
    End Sub
#End Region

#Region "Misc Methods"
    ''' <summary>
    ''' Every failure is gathered before anything is thrown, so the caller sees all problems in one
    ''' AvValidationException; the flag named valid becomes True once any failure is recorded, and
    ''' that is what triggers the throw.
    ''' </summary>
    Protected Overridable Sub ValidateField()
        Dim valid As Boolean = False
        Dim exceptions As New List(Of AvDataException)

        For Each field As DataField In MyBase._fields
            If (Not field.Nullable) Then
                ' Only String and Date fields are checked for a missing value, so integer keys
                ' left at 0 pass. Example: AddedBy set to three spaces trims to empty and yields
                ' AvMissingDataException.
                If (field.DataType Is GetType(String)) Then
                    If (field.CurrentValue.ToString().Trim() = String.Empty) Then
                        valid = True
                        exceptions.Add(New AvMissingDataException(field))
                    End If
                ElseIf (field.DataType Is GetType(Date)) Then
                    ' DateAdded still at its MyDateTime.MinValue default counts as invalid, so
                    ' callers must set it before an insert or update.
                    If (field.CurrentValue = MyDateTime.MinValue) Then
                        valid = True
                        exceptions.Add(New AvInvalidDataException(field))
                    End If
                End If
            End If

            ' The length check covers every String field, nullable or not, and counts characters
            ' before any trimming: a 31-character AddedBy exceeds its MaxLength of 30 and yields
            ' AvDataOverflowException.
            If (field.DataType Is GetType(String)) Then
                If (field.CurrentValue.ToString().Length > field.MaxLength) Then
                    valid = True
                    exceptions.Add(New AvDataOverflowException(field))
                End If
            End If
        Next

        If (valid) Then Throw New AvValidationException("Update", TABLE_NAME, exceptions)
    End Sub

    'Set all the default values here for each field
    Private Sub SetDefaults()
        ' Current and original start equal, so a new object has no pending difference between
        ' them.
        _sysRoleId.CurrentValue = 0
        _sysRoleId.OriginalValue = _sysRoleId.CurrentValue
        _sysRoleId.Nullable = False

        _sysMenuGroupNo.CurrentValue = 0
        _sysMenuGroupNo.OriginalValue = _sysMenuGroupNo.CurrentValue
        _sysMenuGroupNo.Nullable = False

        _addedBy.CurrentValue = String.Empty
        _addedBy.OriginalValue = _addedBy.CurrentValue
        _addedBy.Nullable = False
        _addedBy.MaxLength = 30

        _dateAdded.CurrentValue = MyDateTime.MinValue
        _dateAdded.OriginalValue = _dateAdded.CurrentValue
        _dateAdded.Nullable = False

    End Sub

#End Region

#Region "Parameters"
    ''' <summary>
    ''' Insert sends current values for all four columns and registers a ReturnValue parameter for
    ''' the procedure's return code, which this method does not read.
    ''' </summary>
    Private Sub InitAddParameters(ByVal cmd As SqlCommand)
        cmd.Parameters.Add(FIELD_SYSROLEID, SqlDbType.Int)
        cmd.Parameters(FIELD_SYSROLEID).Value = _sysRoleId.CurrentValue

        cmd.Parameters.Add(FIELD_SYSMENUGROUPNO, SqlDbType.Int)
        cmd.Parameters(FIELD_SYSMENUGROUPNO).Value = _sysMenuGroupNo.CurrentValue

        ' The size of 30 matches the MaxLength given to AddedBy in SetDefaults.
        cmd.Parameters.Add(FIELD_ADDEDBY, SqlDbType.VarChar, 30)
        cmd.Parameters(FIELD_ADDEDBY).Value = _addedBy.CurrentValue

        cmd.Parameters.Add(FIELD_DATEADDED, SqlDbType.DateTime)
        cmd.Parameters(FIELD_DATEADDED).Value = _dateAdded.CurrentValue

        cmd.Parameters.Add("ReturnValue", SqlDbType.Int)
        cmd.Parameters("ReturnValue").Direction = ParameterDirection.ReturnValue
    End Sub

    ''' <summary>
    ''' Both key parameters carry OriginalValue, so the row that was loaded or last saved is the one updated.
    ''' </summary>
    Private Sub InitUpdateParameters(ByVal cmd As SqlCommand)
        cmd.Parameters.Add(FIELD_SYSROLEID, SqlDbType.Int)
        cmd.Parameters(FIELD_SYSROLEID).Value = _sysRoleId.OriginalValue

        cmd.Parameters.Add(FIELD_SYSMENUGROUPNO, SqlDbType.Int)
        cmd.Parameters(FIELD_SYSMENUGROUPNO).Value = _sysMenuGroupNo.OriginalValue

        cmd.Parameters.Add(FIELD_ADDEDBY, SqlDbType.VarChar, 30)
        cmd.Parameters(FIELD_ADDEDBY).Value = _addedBy.CurrentValue

        cmd.Parameters.Add(FIELD_DATEADDED, SqlDbType.DateTime)
        cmd.Parameters(FIELD_DATEADDED).Value = _dateAdded.CurrentValue

    End Sub

    ''' <summary>
    ''' Delete identifies the row by the current key values.
    ''' </summary>
    Private Sub InitDeleteParameters(ByVal cmd As SqlCommand)
        cmd.Parameters.Add(FIELD_SYSROLEID, SqlDbType.Int)
        cmd.Parameters(FIELD_SYSROLEID).Value = _sysRoleId.CurrentValue

        cmd.Parameters.Add(FIELD_SYSMENUGROUPNO, SqlDbType.Int)
        cmd.Parameters(FIELD_SYSMENUGROUPNO).Value = _sysMenuGroupNo.CurrentValue

    End Sub

#End Region


End Class

Public Class PersistentSysRoleMenuGroupCollection(Of T)
    Inherits BaseDataObjectCollection(Of T)

#Region "Constructors"
    Public Sub New(ByVal serverConnection As ServerConnection)
        MyBase.New(serverConnection)
        ' _tableName also goes into the text query in Load and into AvLoadFailedException.
        _tableName = "[SysRoleMenuGroup]"
    End Sub
#End Region

#Region "Load Methods"
    Public Function Load() As Boolean
        Dim reader As SqlDataReader

        ' With no default order the select-all stored procedure runs; otherwise _defaultOrderBy is
        ' appended verbatim, so it must hold a whole clause. Example: "Order By SysRoleId" gives
        ' "Select * From [SysRoleMenuGroup] Order By SysRoleId".
        If (_defaultOrderBy = String.Empty) Then
            reader = _server.ExecuteProcAndReturnReader("sysrolemenugroup_SelectAll")
        Else
            Dim cmd As SqlCommand = CType(MyBase.PrepareTextCommand(String.Format("Select * From {0} {1}", _tableName, _defaultOrderBy)), SqlCommand)
            reader = cmd.ExecuteReader()
        End If
        ' The result of ProcessReader is returned as is, so an empty table gives its result rather
        ' than an AvLoadFailedException.
        Return ProcessReader(reader)
    End Function

    ''' <summary>
    ''' Wraps ProcessReader: when it reports False, _throwNoDataException decides between throwing
    ''' AvLoadFailedException and returning False.
    ''' </summary>
    Private Function ProcessDataReader(ByVal reader As SqlDataReader) As Boolean
        If (Not ProcessReader(reader)) Then
            If (_throwNoDataException) Then
                Throw New AvLoadFailedException(_tableName)
            Else
                Return False
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Loads the single row matching the composite key; a miss is reported through
    ''' ProcessDataReader.
    ''' </summary>
    Public Function Load(ByVal sysRoleId As Integer, ByVal sysMenuGroupNo As Integer) As Boolean
        Dim cmd As SqlCommand = CType(MyBase.PrepareSpCommand("sysrolemenugroup_SelectByDbKey"), SqlCommand)
        cmd.Parameters.Add("SysRoleId", SqlDbType.Int)
        cmd.Parameters("SysRoleId").Value = sysRoleId

        cmd.Parameters.Add("SysMenuGroupNo", SqlDbType.Int)
        cmd.Parameters("SysMenuGroupNo").Value = sysMenuGroupNo

        Return ProcessDataReader(cmd.ExecuteReader())
    End Function
#End Region

    Public Sub Delete(ByVal sysRoleId As Integer, ByVal sysMenuGroupNo As Integer)
        Dim cmd As SqlCommand
        cmd = CType(MyBase.PrepareSpCommand("sysrolemenugroup_DeleteByDbKey"), SqlCommand)
        cmd.Parameters.Add("SysRoleId", SqlDbType.Int)
        cmd.Parameters("SysRoleId").Value = sysRoleId

        cmd.Parameters.Add("SysMenuGroupNo", SqlDbType.Int)
        cmd.Parameters("SysMenuGroupNo").Value = sysMenuGroupNo

        ' ExecuteNonQuery returns the number of rows the procedure affected.
        Dim rowsLeft As Integer = cmd.ExecuteNonQuery()
    End Sub

    Protected Overrides Function AddNewCore() As Object
        ' Each item created through AddNew receives the collection's _server as its DBServer, so
        ' it works against the same server as the collection.
        Dim po As IPersistentObject = CType(MyBase.AddNewCore(), IPersistentObject)
        po.DBServer = _server
        Return po
    End Function

End Class
