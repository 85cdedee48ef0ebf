' Maps one row of the [SysProgram] table onto a BaseDataObject, with each column held in a
' DataField that keeps a current value, an original value and per-column rules such as Nullable
' and MaxLength. The constructor registers every field in the inherited _fields collection and
' seeds defaults. Populate loads a row from a SqlDataReader and leaves the object Unchanged, while
' each property setter reports Modified through DataStateChanged. Update then dispatches on the
' row state to an insert, update or delete stored procedure on the inherited server connection and
' transaction, validating first for inserts and updates and copying the new identity back after an
' insert.
Imports System
Imports System.Collections.Generic
Imports System.Data
Imports System.Data.SqlClient
Imports Obtaza.Data.Core
Imports Obtaza.CodeBase

#Region "PersistentSysProgram : BaseDataObject"

''' <summary>
''' Relies on BaseDataObject for _fields, _dataRowState, _serverConnection and DataStateChanged.
''' Every column handled below goes through those inherited members, so they must be ready by the
''' time the constructor body runs.
''' </summary>
Public Class PersistentSysProgram : Inherits BaseDataObject

#Region "DB Schema"

    ''' <summary>
    ''' Used in the shown code only as the table label carried by the validation exception that
    ''' ValidateField throws.
    ''' </summary>
    Public Const TABLE_NAME As String = "[SysProgram]"
    ''' <summary>
    ''' Each FIELD_ constant names three things at once: the DataField, the reader column read in
    ''' Populate and the stored procedure parameter added in the Init*Parameters methods. Renaming
    ''' one changes all three.
    ''' </summary>
    Public Const FIELD_SYSPROGRAMID As String = "SysProgramID"
    Public Const FIELD_SYSPROGRAMNAME As String = "SysProgramName"
    Public Const FIELD_PROGRAMDESCRIPTION As String = "ProgramDescription"
    Public Const FIELD_EXECUTABLEPATH As String = "ExecutablePath"
    Public Const FIELD_LOGDIR As String = "LogDir"
    Public Const FIELD_SCHEDULEINFO As String = "ScheduleInfo"
    Public Const FIELD_LASTRUNTIME As String = "LastRunTime"
    Public Const FIELD_LASTRUNSTATUS As String = "LastRunStatus"
    Public Const FIELD_NEXTRUNTIME As String = "NextRunTime"
    Public Const FIELD_CREATOR As String = "Creator"
    Public Const FIELD_ISERRORREPORTING As String = "IsErrorReporting"
    Public Const FIELD_ISCONFIGURED As String = "IsConfigured"
    Public Const FIELD_MESSAGE As String = "Message"
    Public Const FIELD_RECORDTIMESTAMP As String = "RecordTimeStamp"
    ''' <summary>
    ''' The third constructor argument is True only for this field, the key column. SetDefaults also
    ''' marks it IsIdentity, and its value is filled from the insert procedure's return value rather
    ''' than sent.
    ''' </summary>
    Protected _sysProgramID As New DataField(FIELD_SYSPROGRAMID, GetType(Int32), True)
    Protected _sysProgramName As New DataField(FIELD_SYSPROGRAMNAME, GetType(String), False)
    Protected _programDescription As New DataField(FIELD_PROGRAMDESCRIPTION, GetType(String), False)
    Protected _executablePath As New DataField(FIELD_EXECUTABLEPATH, GetType(String), False)
    Protected _logDir As New DataField(FIELD_LOGDIR, GetType(String), False)
    Protected _scheduleInfo As New DataField(FIELD_SCHEDULEINFO, GetType(String), False)
    Protected _lastRunTime As New DataField(FIELD_LASTRUNTIME, GetType(DateTime), False)
    Protected _lastRunStatus As New DataField(FIELD_LASTRUNSTATUS, GetType(String), False)
    Protected _nextRunTime As New DataField(FIELD_NEXTRUNTIME, GetType(DateTime), False)
    Protected _creator As New DataField(FIELD_CREATOR, GetType(String), False)
    Protected _isErrorReporting As New DataField(FIELD_ISERRORREPORTING, GetType(Boolean), False)
    Protected _isConfigured As New DataField(FIELD_ISCONFIGURED, GetType(Boolean), False)
    Protected _message As New DataField(FIELD_MESSAGE, GetType(String), False)
    Protected _recordTimeStamp As New DataField(FIELD_RECORDTIMESTAMP, GetType(DateTime), False)

#End Region

#Region "Constructors"

    ''' <summary>
    ''' VB runs the field initializers above right after MyBase.New, so the DataField objects exist
    ''' before InitializeDataFieldCollection adds them to _fields. SetDefaults then fills in the
    ''' values and rules that ValidateField later reads through that collection.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeDataFieldCollection()
        SetDefaults()
    End Sub

#End Region

#Region "Properties"

    Public Property SysProgramID() As Int32
        Get
            Return CType(_sysProgramID.CurrentValue, Int32)
        End Get
        Set(ByVal value As Int32)
            ' Modified is reported only when the new value differs from the current one. IsDirty
            ' below is set to True even when the same value is assigned again. Every setter in
            ' this class follows this pattern.
            If _sysProgramID.CurrentValue <> value Then
                DataStateChanged(DataRowState.Modified, FIELD_SYSPROGRAMID)
            End If
            _sysProgramID.CurrentValue = value
            _sysProgramID.IsDirty = True
        End Set
    End Property

    Public Property SysProgramName() As String
        Get
            Return CType(_sysProgramName.CurrentValue, String)
        End Get
        Set(ByVal value As String)
            ' CurrentValue is an Object, so this is a late-bound comparison against the string
            ' being assigned.
            If _sysProgramName.CurrentValue <> value Then
                DataStateChanged(DataRowState.Modified, FIELD_SYSPROGRAMNAME)
            End If
            _sysProgramName.CurrentValue = value
            _sysProgramName.IsDirty = True
        End Set
    End Property

    Public Property ProgramDescription() As String
        Get
            Return CType(_programDescription.CurrentValue, String)
        End Get
        Set(ByVal value As String)
            If _programDescription.CurrentValue <> value Then
                DataStateChanged(DataRowState.Modified, FIELD_PROGRAMDESCRIPTION)
            End If
            _programDescription.CurrentValue = value
            _programDescription.IsDirty = True
        End Set
    End Property

    Public Property ExecutablePath() As String
        Get
            Return CType(_executablePath.CurrentValue, String)
        End Get
        Set(ByVal value As String)
            If _executablePath.CurrentValue <> value Then
                DataStateChanged(DataRowState.Modified, FIELD_EXECUTABLEPATH)
            End If
            _executablePath.CurrentValue = value
            _executablePath.IsDirty = True
        End Set
    End Property

    Public Property LogDir() As String
        Get
            Return CType(_logDir.CurrentValue, String)
        End Get
        Set(ByVal value As String)
            If _logDir.CurrentValue <> value Then
                DataStateChanged(DataRowState.Modified, FIELD_LOGDIR)
            End If
            _logDir.CurrentValue = value
            _logDir.IsDirty = True
        End Set
    End Property

    Public Property ScheduleInfo() As String
        Get
            Return CType(_scheduleInfo.CurrentValue, String)
        End Get
        Set(ByVal value As String)
            If _scheduleInfo.CurrentValue <> value Then
                DataStateChanged(DataRowState.Modified, FIELD_SCHEDULEINFO)
            End If
            _scheduleInfo.CurrentValue = value
            _scheduleInfo.IsDirty = True
        End Set
    End Property

    ''' <summary>
    ''' Comparing the new DateTime with the stored one decides whether the row becomes Modified.
    ''' Assigning a time equal to the current one leaves the row state as it was.
    ''' </summary>
    Public Property LastRunTime() As DateTime
        Get
            Return CType(_lastRunTime.CurrentValue, DateTime)
        End Get
        Set(ByVal value As DateTime)
            If _lastRunTime.CurrentValue <> value Then
                DataStateChanged(DataRowState.Modified, FIELD_LASTRUNTIME)
            End If
            _lastRunTime.CurrentValue = value
            _lastRunTime.IsDirty = True
        End Set
    End Property

    Public Property LastRunStatus() As String
        Get
            Return CType(_lastRunStatus.CurrentValue, String)
        End Get
        Set(ByVal value As String)
            If _lastRunStatus.CurrentValue <> value Then
                DataStateChanged(DataRowState.Modified, FIELD_LASTRUNSTATUS)
            End If
            _lastRunStatus.CurrentValue = value
            _lastRunStatus.IsDirty = True
        End Set
    End Property

    Public Property NextRunTime() As DateTime
        Get
            Return CType(_nextRunTime.CurrentValue, DateTime)
        End Get
        Set(ByVal value As DateTime)
            If _nextRunTime.CurrentValue <> value Then
                DataStateChanged(DataRowState.Modified, FIELD_NEXTRUNTIME)
            End If
            _nextRunTime.CurrentValue = value
            _nextRunTime.IsDirty = True
        End Set
    End Property

    Public Property Creator() As String
        Get
            Return CType(_creator.CurrentValue, String)
        End Get
        Set(ByVal value As String)
            If _creator.CurrentValue <> value Then
                DataStateChanged(DataRowState.Modified, FIELD_CREATOR)
            End If
            _creator.CurrentValue = value
            _creator.IsDirty = True
        End Set
    End Property

    ''' <summary>
    ''' Boolean flags compare the same way. Setting False on a fresh object, whose default is False,
    ''' raises no state change.
    ''' </summary>
    Public Property IsErrorReporting() As Boolean
        Get
            Return CType(_isErrorReporting.CurrentValue, Boolean)
        End Get
        Set(ByVal value As Boolean)
            If _isErrorReporting.CurrentValue <> value Then
                DataStateChanged(DataRowState.Modified, FIELD_ISERRORREPORTING)
            End If
            _isErrorReporting.CurrentValue = value
            _isErrorReporting.IsDirty = True
        End Set
    End Property

    Public Property IsConfigured() As Boolean
        Get
            Return CType(_isConfigured.CurrentValue, Boolean)
        End Get
        Set(ByVal value As Boolean)
            If _isConfigured.CurrentValue <> value Then
                DataStateChanged(DataRowState.Modified, FIELD_ISCONFIGURED)
            End If
            _isConfigured.CurrentValue = value
            _isConfigured.IsDirty = True
        End Set
    End Property

    Public Property Message() As String
        Get
            Return CType(_message.CurrentValue, String)
        End Get
        Set(ByVal value As String)
            If _message.CurrentValue <> value Then
                DataStateChanged(DataRowState.Modified, FIELD_MESSAGE)
            End If
            _message.CurrentValue = value
            _message.IsDirty = True
        End Set
    End Property

    Public Property RecordTimeStamp() As DateTime
        Get
            Return CType(_recordTimeStamp.CurrentValue, DateTime)
        End Get
        Set(ByVal value As DateTime)
            If _recordTimeStamp.CurrentValue <> value Then
                DataStateChanged(DataRowState.Modified, FIELD_RECORDTIMESTAMP)
            End If
            _recordTimeStamp.CurrentValue = value
            _recordTimeStamp.IsDirty = True
        End Set
    End Property

#End Region

#Region "Methods"

    ''' <summary>
    ''' Copies each non-NULL column into both CurrentValue and OriginalValue, so a freshly loaded
    ''' field shows no difference between the two. A NULL column is skipped and keeps whatever the
    ''' field held before, which on a new object is the SetDefaults value, for example String.Empty
    ''' or MyDateTime.MinValue. SqlDataReader indexing by name throws if the result set lacks any of
    ''' these columns.
    ''' </summary>
    Protected Overrides Sub Populate(ByVal reader As SqlDataReader)
        If Not IsDBNull(reader(FIELD_SYSPROGRAMID)) Then
            _sysProgramID.CurrentValue = reader(FIELD_SYSPROGRAMID)
            _sysProgramID.OriginalValue = reader(FIELD_SYSPROGRAMID)
        End If
        If Not IsDBNull(reader(FIELD_SYSPROGRAMNAME)) Then
            _sysProgramName.CurrentValue = reader(FIELD_SYSPROGRAMNAME)
            _sysProgramName.OriginalValue = reader(FIELD_SYSPROGRAMNAME)
        End If
        If Not IsDBNull(reader(FIELD_PROGRAMDESCRIPTION)) Then
            _programDescription.CurrentValue = reader(FIELD_PROGRAMDESCRIPTION)
            _programDescription.OriginalValue = reader(FIELD_PROGRAMDESCRIPTION)
        End If
        If Not IsDBNull(reader(FIELD_EXECUTABLEPATH)) Then
            _executablePath.CurrentValue = reader(FIELD_EXECUTABLEPATH)
            _executablePath.OriginalValue = reader(FIELD_EXECUTABLEPATH)
        End If
        If Not IsDBNull(reader(FIELD_LOGDIR)) Then
            _logDir.CurrentValue = reader(FIELD_LOGDIR)
            _logDir.OriginalValue = reader(FIELD_LOGDIR)
        End If
        If Not IsDBNull(reader(FIELD_SCHEDULEINFO)) Then
            _scheduleInfo.CurrentValue = reader(FIELD_SCHEDULEINFO)
            _scheduleInfo.OriginalValue = reader(FIELD_SCHEDULEINFO)
        End If
        If Not IsDBNull(reader(FIELD_LASTRUNTIME)) Then
            _lastRunTime.CurrentValue = reader(FIELD_LASTRUNTIME)
            _lastRunTime.OriginalValue = reader(FIELD_LASTRUNTIME)
        End If
        If Not IsDBNull(reader(FIELD_LASTRUNSTATUS)) Then
            _lastRunStatus.CurrentValue = reader(FIELD_LASTRUNSTATUS)
            _lastRunStatus.OriginalValue = reader(FIELD_LASTRUNSTATUS)
        End If
        If Not IsDBNull(reader(FIELD_NEXTRUNTIME)) Then
            _nextRunTime.CurrentValue = reader(FIELD_NEXTRUNTIME)
            _nextRunTime.OriginalValue = reader(FIELD_NEXTRUNTIME)
        End If
        If Not IsDBNull(reader(FIELD_CREATOR)) Then
            _creator.CurrentValue = reader(FIELD_CREATOR)
            _creator.OriginalValue = reader(FIELD_CREATOR)
        End If
        If Not IsDBNull(reader(FIELD_ISERRORREPORTING)) Then
            _isErrorReporting.CurrentValue = reader(FIELD_ISERRORREPORTING)
            _isErrorReporting.OriginalValue = reader(FIELD_ISERRORREPORTING)
        End If
        If Not IsDBNull(reader(FIELD_ISCONFIGURED)) Then
            _isConfigured.CurrentValue = reader(FIELD_ISCONFIGURED)
            _isConfigured.OriginalValue = reader(FIELD_ISCONFIGURED)
        End If
        If Not IsDBNull(reader(FIELD_MESSAGE)) Then
            _message.CurrentValue = reader(FIELD_MESSAGE)
            _message.OriginalValue = reader(FIELD_MESSAGE)
        End If
        If Not IsDBNull(reader(FIELD_RECORDTIMESTAMP)) Then
            _recordTimeStamp.CurrentValue = reader(FIELD_RECORDTIMESTAMP)
            _recordTimeStamp.OriginalValue = reader(FIELD_RECORDTIMESTAMP)
        End If
        ' The state is set directly rather than through DataStateChanged, so a following Update
        ' does nothing until a property setter marks the row Modified.
        _dataRowState = DataRowState.Unchanged
    End Sub

    ''' <summary>
    ''' Does nothing for an Unchanged row. Otherwise it needs _serverConnection.ActiveConnection to
    ''' be a SqlConnection, because the CType throws for any other connection type. The active
    ''' transaction is attached so the command takes part in whatever transaction the connection
    ''' holds.
    ''' </summary>
    Public Overrides Sub Update()
        If _dataRowState = DataRowState.Unchanged Then Return

        Using cmd As New SqlCommand

            cmd.Connection = CType( _
                _serverConnection.ActiveConnection, _
                SqlConnection _
            )
            cmd.CommandType = CommandType.StoredProcedure
            cmd.Transaction = _serverConnection.ActiveTransaction
            ' The branches differ in both procedure and parameters. Added sends every column
            ' except the key, Modified sends the key plus columns, and Deleted sends only the key.
            ' For any other state CommandText stays empty, and ExecuteNonQuery throws before
            ' anything is sent.
            If _dataRowState = DataRowState.Added Then
                ' Validation throws before the command runs. A rejected row therefore keeps its
                ' Added or Modified state and can be corrected and saved again.
                ValidateField()
                cmd.CommandText = "sysprogram_Insert"
                InitAddParameters(cmd)
            ElseIf _dataRowState = DataRowState.Modified Then
                ValidateField()
                cmd.CommandText = "sysprogram_Update"
                InitUpdateParameters(cmd)
            ElseIf _dataRowState = DataRowState.Deleted Then
                ' Deletion skips ValidateField because only SysProgramID is sent, and the key is
                ' not a string or DateTime field that ValidateField would check.
                cmd.CommandText = "sysprogram_DeleteByDbKey"
                InitDeleteParameters(cmd)
            End If

            ' If the procedure fails, the exception leaves through the Using block and the final
            ' state reset is skipped, so the row keeps its pending state.
            cmd.ExecuteNonQuery()
            If _dataRowState = DataRowState.Added Then
                ' The insert procedure's RETURN value is read as the new key. For example, a
                ' return of 42 sets both CurrentValue and OriginalValue to 42, so a later Modified
                ' save targets row 42. The "ReturnValue" parameter exists only when
                ' InitAddParameters ran, which is why this step is limited to Added.
                _sysProgramID.CurrentValue = cmd.Parameters("ReturnValue").Value
                _sysProgramID.OriginalValue = _sysProgramID.CurrentValue
            End If
        End Using
        ' Reached only after a successful call. A deleted object also becomes Unchanged here, so
        ' calling Update again sends nothing. IsDirty flags on the fields are not cleared here.
        _dataRowState = DataRowState.Unchanged
    End Sub

    ''' <summary>
    ''' Overridable hook through which every field reaches _fields. An override that skips base
    ''' behaviour decides which fields ValidateField will ever check.
    ''' </summary>
    Protected Overridable Sub OnAddingDataFieldToCollection(ByVal field As DataField)
        _fields.Add(field)
    End Sub

    ''' <summary>
    ''' The registration order here is the order ValidateField walks the fields, and so the order of
    ''' the errors inside the thrown exception.
    ''' </summary>
    Protected Sub InitializeDataFieldCollection()
        OnAddingDataFieldToCollection(_sysProgramID)
        OnAddingDataFieldToCollection(_sysProgramName)
        OnAddingDataFieldToCollection(_programDescription)
        OnAddingDataFieldToCollection(_executablePath)
        OnAddingDataFieldToCollection(_logDir)
        OnAddingDataFieldToCollection(_scheduleInfo)
        OnAddingDataFieldToCollection(_lastRunTime)
        OnAddingDataFieldToCollection(_lastRunStatus)
        OnAddingDataFieldToCollection(_nextRunTime)
        OnAddingDataFieldToCollection(_creator)
        OnAddingDataFieldToCollection(_isErrorReporting)
        OnAddingDataFieldToCollection(_isConfigured)
        OnAddingDataFieldToCollection(_message)
        OnAddingDataFieldToCollection(_recordTimeStamp)
    End Sub

    ''' <summary>
    ''' Collects every violation before throwing, so callers see all problems at once. The rules are
    ''' these. A non-nullable string must contain non-whitespace text. A non-nullable DateTime must
    ''' not equal MyDateTime.MinValue. Any string longer than its MaxLength overflows, nullable or
    ''' not. Int32 and Boolean fields are never checked, so a SysProgramID of 0 passes.
    ''' </summary>
    Protected Overridable Sub ValidateField()
        Dim exceptionCollection As List(Of AvDataException)
        Dim thrownException As Boolean = False
        exceptionCollection = New List(Of AvDataException)

        For Each fld As DataField In _fields
            If Not fld.Nullable Then
                If fld.DataType Is GetType(String) Then
                    ' Trimming first means whitespace counts as missing. For example,
                    ' SysProgramName set to three spaces is reported as missing data, not
                    ' accepted.
                    If fld.CurrentValue.ToString().Trim() = String.Empty Then
                        thrownException = True
                        exceptionCollection.Add(New AvMissingDataException(fld))
                    End If
                ElseIf (fld.DataType Is GetType(DateTime)) AndAlso fld.CurrentValue = MyDateTime.MinValue Then
                    thrownException = True
                    exceptionCollection.Add(New AvInvalidDataException(fld))
                End If
            End If
            ' Independent of the Nullable branch, so one field can produce two errors. For
            ' example, a 16-character Creator exceeds its MaxLength of 15 and is reported as an
            ' overflow.
            If (fld.DataType Is GetType(String)) AndAlso (fld.CurrentValue.ToString().Length > fld.MaxLength) Then
                thrownException = True
                exceptionCollection.Add(New AvDataOverflowException(fld))
            End If
        Next fld

        If thrownException Then
            ' A single exception carries the whole list, labelled with the operation name and
            ' TABLE_NAME.
            Throw New AvValidationException("Update", TABLE_NAME, exceptionCollection)
        End If
    End Sub

    ''' <summary>
    ''' Sets CurrentValue and OriginalValue equal so a new object starts without differences. The
    ''' MaxLength values here mirror the VarChar sizes in InitAddParameters and
    ''' InitUpdateParameters, so changing a column width means changing all three places.
    ''' </summary>
    Private Sub SetDefaults()
        _sysProgramID.CurrentValue = 0
        _sysProgramID.OriginalValue = _sysProgramID.CurrentValue
        ' The key is marked non-nullable, but ValidateField only checks strings and DateTimes, so
        ' this flag has no effect on that check.
        _sysProgramID.Nullable = False
        _sysProgramID.IsIdentity = True
        _sysProgramName.CurrentValue = String.Empty
        _sysProgramName.OriginalValue = _sysProgramName.CurrentValue
        _sysProgramName.Nullable = False
        _sysProgramName.MaxLength = 30
        _programDescription.CurrentValue = String.Empty
        _programDescription.OriginalValue = _programDescription.CurrentValue
        _programDescription.Nullable = False
        _programDescription.MaxLength = 200
        _executablePath.CurrentValue = String.Empty
        _executablePath.OriginalValue = _executablePath.CurrentValue
        _executablePath.Nullable = False
        _executablePath.MaxLength = 200
        _logDir.CurrentValue = String.Empty
        _logDir.OriginalValue = _logDir.CurrentValue
        _logDir.Nullable = False
        _logDir.MaxLength = 250
        _scheduleInfo.CurrentValue = String.Empty
        _scheduleInfo.OriginalValue = _scheduleInfo.CurrentValue
        _scheduleInfo.Nullable = False
        _scheduleInfo.MaxLength = 100
        _lastRunTime.CurrentValue = MyDateTime.MinValue
        _lastRunTime.OriginalValue = _lastRunTime.CurrentValue
        _lastRunTime.Nullable = False
        _lastRunStatus.CurrentValue = String.Empty
        _lastRunStatus.OriginalValue = _lastRunStatus.CurrentValue
        _lastRunStatus.Nullable = False
        _lastRunStatus.MaxLength = 50
        _nextRunTime.CurrentValue = MyDateTime.MinValue
        _nextRunTime.OriginalValue = _nextRunTime.CurrentValue
        _nextRunTime.Nullable = False
        _creator.CurrentValue = String.Empty
        _creator.OriginalValue = _creator.CurrentValue
        _creator.Nullable = False
        _creator.MaxLength = 15
        _isErrorReporting.CurrentValue = False
        _isErrorReporting.OriginalValue = _isErrorReporting.CurrentValue
        _isErrorReporting.Nullable = False
        _isConfigured.CurrentValue = False
        _isConfigured.OriginalValue = _isConfigured.CurrentValue
        _isConfigured.Nullable = False
        ' Message is the only field here without an explicit Nullable setting. Its missing-data
        ' check therefore depends on the DataField default, while its 255-character limit is
        ' always checked.
        _message.CurrentValue = String.Empty
        _message.OriginalValue = _message.CurrentValue
        _message.MaxLength = 255
        ' The default is the construction time. The insert sends its own Date.Now and the update
        ' omits this column, so this value is never the one written.
        _recordTimeStamp.CurrentValue = Date.Now
        _recordTimeStamp.OriginalValue = _recordTimeStamp.CurrentValue
        _recordTimeStamp.Nullable = False
    End Sub

    ''' <summary>
    ''' Builds insert parameters for every column except SysProgramID, whose value comes back
    ''' through the ReturnValue parameter added last. Values are taken from CurrentValue at the
    ''' moment Update runs, after validation.
    ''' </summary>
    Private Sub InitAddParameters(ByVal cmd As SqlCommand)
        cmd.Parameters.Add(FIELD_SYSPROGRAMNAME, SqlDbType.VarChar, 30)
        cmd.Parameters(FIELD_SYSPROGRAMNAME).Value = _sysProgramName.CurrentValue
        cmd.Parameters.Add(FIELD_PROGRAMDESCRIPTION, SqlDbType.VarChar, 200)
        cmd.Parameters(FIELD_PROGRAMDESCRIPTION).Value = _programDescription.CurrentValue
        cmd.Parameters.Add(FIELD_EXECUTABLEPATH, SqlDbType.VarChar, 200)
        cmd.Parameters(FIELD_EXECUTABLEPATH).Value = _executablePath.CurrentValue
        cmd.Parameters.Add(FIELD_LOGDIR, SqlDbType.VarChar, 250)
        cmd.Parameters(FIELD_LOGDIR).Value = _logDir.CurrentValue
        cmd.Parameters.Add(FIELD_SCHEDULEINFO, SqlDbType.VarChar, 100)
        cmd.Parameters(FIELD_SCHEDULEINFO).Value = _scheduleInfo.CurrentValue
        cmd.Parameters.Add(FIELD_LASTRUNTIME, SqlDbType.DateTime)
        cmd.Parameters(FIELD_LASTRUNTIME).Value = _lastRunTime.CurrentValue
        cmd.Parameters.Add(FIELD_LASTRUNSTATUS, SqlDbType.VarChar, 50)
        cmd.Parameters(FIELD_LASTRUNSTATUS).Value = _lastRunStatus.CurrentValue
        cmd.Parameters.Add(FIELD_NEXTRUNTIME, SqlDbType.DateTime)
        cmd.Parameters(FIELD_NEXTRUNTIME).Value = _nextRunTime.CurrentValue
        cmd.Parameters.Add(FIELD_CREATOR, SqlDbType.VarChar, 15)
        cmd.Parameters(FIELD_CREATOR).Value = _creator.CurrentValue
        cmd.Parameters.Add(FIELD_ISERRORREPORTING, SqlDbType.Bit)
        cmd.Parameters(FIELD_ISERRORREPORTING).Value = _isErrorReporting.CurrentValue
        cmd.Parameters.Add(FIELD_ISCONFIGURED, SqlDbType.Bit)
        cmd.Parameters(FIELD_ISCONFIGURED).Value = _isConfigured.CurrentValue
        cmd.Parameters.Add(FIELD_MESSAGE, SqlDbType.VarChar, 255)
        cmd.Parameters(FIELD_MESSAGE).Value = _message.CurrentValue
        cmd.Parameters.Add(FIELD_RECORDTIMESTAMP, SqlDbType.DateTime)
        ' The timestamp sent is the time of the insert call, not the RecordTimeStamp property, so
        ' a value assigned to that property is not written on insert.
        cmd.Parameters(FIELD_RECORDTIMESTAMP).Value = Date.Now
        ' This parameter's Direction is ReturnValue, so after ExecuteNonQuery Update reads the
        ' procedure's RETURN result from it as the new key.
        cmd.Parameters.Add("ReturnValue", SqlDbType.Int)
        cmd.Parameters("ReturnValue").Direction = ParameterDirection.ReturnValue
    End Sub

    ''' <summary>
    ''' Sends the key to identify the row plus the current value of every other column except
    ''' RecordTimeStamp. All columns go regardless of IsDirty, so unchanged columns are rewritten
    ''' with their loaded values.
    ''' </summary>
    Private Sub InitUpdateParameters(ByVal cmd As SqlCommand)
        cmd.Parameters.Add(FIELD_SYSPROGRAMID, SqlDbType.Int)
        cmd.Parameters(FIELD_SYSPROGRAMID).Value = _sysProgramID.CurrentValue
        cmd.Parameters.Add(FIELD_SYSPROGRAMNAME, SqlDbType.VarChar, 30)
        cmd.Parameters(FIELD_SYSPROGRAMNAME).Value = _sysProgramName.CurrentValue
        cmd.Parameters.Add(FIELD_PROGRAMDESCRIPTION, SqlDbType.VarChar, 200)
        cmd.Parameters(FIELD_PROGRAMDESCRIPTION).Value = _programDescription.CurrentValue
        cmd.Parameters.Add(FIELD_EXECUTABLEPATH, SqlDbType.VarChar, 200)
        cmd.Parameters(FIELD_EXECUTABLEPATH).Value = _executablePath.CurrentValue
        cmd.Parameters.Add(FIELD_LOGDIR, SqlDbType.VarChar, 250)
        cmd.Parameters(FIELD_LOGDIR).Value = _logDir.CurrentValue
        cmd.Parameters.Add(FIELD_SCHEDULEINFO, SqlDbType.VarChar, 100)
        cmd.Parameters(FIELD_SCHEDULEINFO).Value = _scheduleInfo.CurrentValue
        cmd.Parameters.Add(FIELD_LASTRUNTIME, SqlDbType.DateTime)
        cmd.Parameters(FIELD_LASTRUNTIME).Value = _lastRunTime.CurrentValue
        cmd.Parameters.Add(FIELD_LASTRUNSTATUS, SqlDbType.VarChar, 50)
        cmd.Parameters(FIELD_LASTRUNSTATUS).Value = _lastRunStatus.CurrentValue
        cmd.Parameters.Add(FIELD_NEXTRUNTIME, SqlDbType.DateTime)
        cmd.Parameters(FIELD_NEXTRUNTIME).Value = _nextRunTime.CurrentValue
        cmd.Parameters.Add(FIELD_CREATOR, SqlDbType.VarChar, 15)
        cmd.Parameters(FIELD_CREATOR).Value = _creator.CurrentValue
        cmd.Parameters.Add(FIELD_ISERRORREPORTING, SqlDbType.Bit)
        cmd.Parameters(FIELD_ISERRORREPORTING).Value = _isErrorReporting.CurrentValue
        cmd.Parameters.Add(FIELD_ISCONFIGURED, SqlDbType.Bit)
        cmd.Parameters(FIELD_ISCONFIGURED).Value = _isConfigured.CurrentValue
        cmd.Parameters.Add(FIELD_MESSAGE, SqlDbType.VarChar, 255)
        cmd.Parameters(FIELD_MESSAGE).Value = _message.CurrentValue
    End Sub

    ''' <summary>
    ''' Only the key is needed. The value comes from CurrentValue, so changing SysProgramID before a
    ''' delete targets the new ID, not the loaded one.
    ''' </summary>
    Private Sub InitDeleteParameters(ByVal cmd As SqlCommand)
        cmd.Parameters.Add(FIELD_SYSPROGRAMID, SqlDbType.Int)
        cmd.Parameters(FIELD_SYSPROGRAMID).Value = _sysProgramID.CurrentValue
    End Sub

#End Region

End Class

#End Region
