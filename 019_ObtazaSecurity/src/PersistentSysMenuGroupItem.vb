' Maps one row of the [SysMenuGroupItem] table to an object whose columns are held in DataField
' instances, each keeping a current and an original value. The constructor builds the fields,
' registers them in the inherited field list and gives them defaults, sizes and nullability.
' Populate fills them from a SqlDataReader and marks the row Unchanged. Property setters write
' current values and report Modified changes, and Update turns the row state into a call to the
' insert, update or delete stored procedure on the shared connection and transaction. Inserts and
' updates pass through ValidateField first, and after a successful call the key originals are
' moved up to the current keys.
Imports System.Data
Imports System.Data.SqlClient
Imports Obtaza.Data.Core
Imports Obtaza.CodeBase

Public Class PersistentSysMenuGroupItem
    Inherits BaseDataObject

    ''' <summary>
    ''' The collection class repeats this bracketed literal in its own constructor instead of using
    ''' the constant, so a rename has to change both places.
    ''' </summary>
    Public Const TABLE_NAME As String = "[SysMenuGroupItem]"

    ''' <summary>
    ''' Each column name is also the stored procedure parameter name and the reader column name, so
    ''' it has to match the database exactly.
    ''' </summary>
    Public Const FIELD_SYSMENUGROUPNO As String = "SysMenuGroupNo"
    Public Const FIELD_SYSMENUGROUPITEMNO As String = "SysMenuGroupItemNo"
    Public Const FIELD_MENUNAME As String = "MenuName"
    Public Const FIELD_MENUTEXT As String = "MenuText"
    Public Const FIELD_TOOLTIPTEXT As String = "ToolTipText"
    Public Const FIELD_ORDERNO As String = "OrderNo"
    Public Const FIELD_MENULEVEL As String = "MenuLevel"
    Public Const FIELD_IMAGEINDEX As String = "ImageIndex"

    ''' <summary>
    ''' Each DataField keeps CurrentValue (the edited value) and OriginalValue (the value as loaded
    ''' or last saved); SysMenuGroupNo and SysMenuGroupItemNo together form the key passed to the
    ''' select, update and delete procedures.
    ''' </summary>
    Protected _sysMenuGroupNo As DataField
    Protected _sysMenuGroupItemNo As DataField
    Protected _menuName As DataField
    Protected _menuText As DataField
    Protected _toolTipText As DataField
    Protected _orderNo As DataField
    Protected _menuLevel As DataField
    Protected _imageIndex As DataField

    ' constructor
    Public Sub New()
        ' Both key fields are built with True as the third argument and the rest with False;
        ' Nullable for each field is set separately in SetDefaults.
        _sysMenuGroupNo = New DataField(FIELD_SYSMENUGROUPNO, GetType(Int32), True)
        _sysMenuGroupItemNo = New DataField(FIELD_SYSMENUGROUPITEMNO, GetType(Int32), True)
        _menuName = New DataField(FIELD_MENUNAME, GetType(String), False)
        _menuText = New DataField(FIELD_MENUTEXT, GetType(String), False)
        _toolTipText = New DataField(FIELD_TOOLTIPTEXT, GetType(String), False)
        _orderNo = New DataField(FIELD_ORDERNO, GetType(Int32), False)
        _menuLevel = New DataField(FIELD_MENULEVEL, GetType(Int32), False)
        _imageIndex = New DataField(FIELD_IMAGEINDEX, GetType(Int32), False)

        ' Order matters: the fields must exist before they are registered, and SetDefaults sets
        ' the Nullable and MaxLength values that ValidateField reads later.
        InitializeDataFieldCollection()
        SetDefaults()
    End Sub

#Region "Properties"

    ''' <summary>
    ''' Every setter follows the same pattern: the change is reported to the base class only when
    ''' the new value differs, but IsDirty is set on every assignment, even when the same value is
    ''' written back.
    ''' </summary>
    Public Property SysMenuGroupNo() As Int32
        Get
            Return CType(_sysMenuGroupNo.CurrentValue, Int32)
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
            Return CType(_sysMenuGroupItemNo.CurrentValue, Int32)
        End Get
        Set(ByVal Value As Int32)
            If _sysMenuGroupItemNo.CurrentValue <> Value Then
                DataStateChanged(DataRowState.Modified, FIELD_SYSMENUGROUPITEMNO)
            End If
            _sysMenuGroupItemNo.CurrentValue = Value
            _sysMenuGroupItemNo.IsDirty = True
        End Set
    End Property

    Public Property MenuName() As String
        Get
            Return CStr(_menuName.CurrentValue)
        End Get
        Set(ByVal Value As String)
            If _menuName.CurrentValue <> Value Then
                DataStateChanged(DataRowState.Modified, FIELD_MENUNAME)
            End If
            _menuName.CurrentValue = Value
            _menuName.IsDirty = True
        End Set
    End Property

    Public Property MenuText() As String
        Get
            Return CStr(_menuText.CurrentValue)
        End Get
        Set(ByVal Value As String)
            If _menuText.CurrentValue <> Value Then
                DataStateChanged(DataRowState.Modified, FIELD_MENUTEXT)
            End If
            _menuText.CurrentValue = Value
            _menuText.IsDirty = True
        End Set
    End Property

    Public Property ToolTipText() As String
        Get
            Return CStr(_toolTipText.CurrentValue)
        End Get
        Set(ByVal Value As String)
            If _toolTipText.CurrentValue <> Value Then
                DataStateChanged(DataRowState.Modified, FIELD_TOOLTIPTEXT)
            End If
            _toolTipText.CurrentValue = Value
            _toolTipText.IsDirty = True
        End Set
    End Property

    Public Property OrderNo() As Int32
        Get
            Return CType(_orderNo.CurrentValue, Int32)
        End Get
        Set(ByVal Value As Int32)
            If _orderNo.CurrentValue <> Value Then
                DataStateChanged(DataRowState.Modified, FIELD_ORDERNO)
            End If
            _orderNo.CurrentValue = Value
            _orderNo.IsDirty = True
        End Set
    End Property

    Public Property MenuLevel() As Int32
        Get
            Return CType(_menuLevel.CurrentValue, Int32)
        End Get
        Set(ByVal Value As Int32)
            If _menuLevel.CurrentValue <> Value Then
                DataStateChanged(DataRowState.Modified, FIELD_MENULEVEL)
            End If
            _menuLevel.CurrentValue = Value
            _menuLevel.IsDirty = True
        End Set
    End Property


    Public Property ImageIndex() As Int32
        Get
            Return CType(_imageIndex.CurrentValue, Int32)
        End Get
        Set(ByVal Value As Int32)
            If _imageIndex.CurrentValue <> Value Then
                DataStateChanged(DataRowState.Modified, FIELD_IMAGEINDEX)
            End If
            _imageIndex.CurrentValue = Value
            _imageIndex.IsDirty = True
        End Set
    End Property

#End Region

#Region "Logic"

#Region "Persistence Logic"

    ''' <summary>
    ''' Copies each non-null column into both CurrentValue and OriginalValue, so a freshly loaded
    ''' object has no pending change. A DBNull column keeps the default from SetDefaults; for
    ''' example, a NULL ToolTipText stays String.Empty. Writing the fields directly rather than
    ''' through the properties raises no change reports.
    ''' </summary>
    Protected Overrides Sub Populate(ByVal reader As SqlDataReader)
        If IsDBNull(reader.Item(FIELD_SYSMENUGROUPNO)) = False Then
            _sysMenuGroupNo.CurrentValue = reader.Item(FIELD_SYSMENUGROUPNO)
            _sysMenuGroupNo.OriginalValue = reader.Item(FIELD_SYSMENUGROUPNO)
        End If

        If IsDBNull(reader.Item(FIELD_SYSMENUGROUPITEMNO)) = False Then
            _sysMenuGroupItemNo.CurrentValue = reader.Item(FIELD_SYSMENUGROUPITEMNO)
            _sysMenuGroupItemNo.OriginalValue = reader.Item(FIELD_SYSMENUGROUPITEMNO)
        End If

        If IsDBNull(reader.Item(FIELD_MENUNAME)) = False Then
            _menuName.CurrentValue = reader.Item(FIELD_MENUNAME)
            _menuName.OriginalValue = reader.Item(FIELD_MENUNAME)
        End If

        If IsDBNull(reader.Item(FIELD_MENUTEXT)) = False Then
            _menuText.CurrentValue = reader.Item(FIELD_MENUTEXT)
            _menuText.OriginalValue = reader.Item(FIELD_MENUTEXT)
        End If

        If IsDBNull(reader.Item(FIELD_TOOLTIPTEXT)) = False Then
            _toolTipText.CurrentValue = reader.Item(FIELD_TOOLTIPTEXT)
            _toolTipText.OriginalValue = reader.Item(FIELD_TOOLTIPTEXT)
        End If

        If IsDBNull(reader.Item(FIELD_ORDERNO)) = False Then
            _orderNo.CurrentValue = reader.Item(FIELD_ORDERNO)
            _orderNo.OriginalValue = reader.Item(FIELD_ORDERNO)
        End If

        If IsDBNull(reader.Item(FIELD_MENULEVEL)) = False Then
            _menuLevel.CurrentValue = reader.Item(FIELD_MENULEVEL)
            _menuLevel.OriginalValue = reader.Item(FIELD_MENULEVEL)
        End If

        If IsDBNull(reader.Item(FIELD_IMAGEINDEX)) = False Then
            _imageIndex.CurrentValue = reader.Item(FIELD_IMAGEINDEX)
            _imageIndex.OriginalValue = reader.Item(FIELD_IMAGEINDEX)
        End If

        ' Set last so the loaded object starts Unchanged, which makes an immediate Update return
        ' without touching the database.
        _dataRowState = DataRowState.Unchanged
    End Sub

    ''' <summary>
    ''' Chooses the procedure from the row state: Added runs the insert procedure with current
    ''' values, Modified runs the update procedure, and Deleted runs the delete procedure. Unchanged
    ''' returns before any command is built.
    ''' </summary>
    Public Overrides Sub Update()
        If _dataRowState = DataRowState.Unchanged Then
            Return
        End If

        ' The command joins the shared connection and its active transaction, so this write
        ' commits or rolls back together with the other work in that transaction.
        Using cmd As New SqlCommand
            cmd.Connection = CType(_serverConnection.ActiveConnection, SqlConnection)
            cmd.CommandType = CommandType.StoredProcedure
            cmd.Transaction = _serverConnection.ActiveTransaction

            If Me._dataRowState = DataRowState.Added Then
                ' Validation runs only for inserts and updates and throws before any command
                ' executes; deletes skip it.
                ValidateField()

                cmd.CommandText = "sysmenugroupitem_Insert"
                InitAddParameters(cmd)
            ElseIf Me._dataRowState = DataRowState.Modified Then
                ValidateField()

                cmd.CommandText = "sysmenugroupitem_Update"
                ' The key parameters carry OriginalValue, so the row that was loaded or last saved
                ' is the one updated.
                InitUpdateParameters(cmd)
            ElseIf Me._dataRowState = DataRowState.Deleted Then
                cmd.CommandText = "sysmenugroupitem_DeleteByDbKey"
                InitDeleteParameters(cmd)
            End If

            cmd.ExecuteNonQuery()
        End Using
        ' Reached only if ExecuteNonQuery returns; an exception leaves the row state and originals
        ' as they were. Copying the keys into OriginalValue makes a later Modified update target
        ' the keys just written. For example, after changing SysMenuGroupItemNo from 3 to 4 and
        ' saving, the next update looks for item 4.
        _dataRowState = DataRowState.Unchanged
        _sysMenuGroupNo.OriginalValue = _sysMenuGroupNo.CurrentValue
        _sysMenuGroupItemNo.OriginalValue = _sysMenuGroupItemNo.CurrentValue
    End Sub

    ''' <summary>
    ''' Overridable hook through which each field enters the inherited _fields list; a subclass can
    ''' override it to act on or filter fields as they are registered.
    ''' </summary>
    Protected Overridable Sub OnAddingDataFieldToCollection(ByVal field As DataField)
        Me._fields.Add(field)
    End Sub

    ''' <summary>
    ''' Registration order sets the order of _fields, and therefore the order of the errors gathered
    ''' by ValidateField.
    ''' </summary>
    Protected Sub InitializeDataFieldCollection()
        OnAddingDataFieldToCollection(_sysMenuGroupNo)
        OnAddingDataFieldToCollection(_sysMenuGroupItemNo)
        OnAddingDataFieldToCollection(_menuName)
        OnAddingDataFieldToCollection(_menuText)
        OnAddingDataFieldToCollection(_toolTipText)
        OnAddingDataFieldToCollection(_orderNo)
        OnAddingDataFieldToCollection(_menuLevel)
        OnAddingDataFieldToCollection(_imageIndex)
    End Sub

    ''' <summary>
    ''' Checks every registered field and collects all problems before throwing a single
    ''' AvValidationException, so the caller sees every failing field at once.
    ''' </summary>
    Protected Overridable Sub ValidateField()
        Dim errors As List(Of AvDataException)
        Dim hasError As Boolean = False
        errors = New List(Of AvDataException)

        Dim field As DataField
        For Each field In Me._fields
            ' A non-nullable string fails when it is empty or all whitespace, for example a
            ' MenuText of three spaces. A non-nullable DateTime fails at MyDateTime.MinValue.
            ' Integer fields are not checked, and no field this class registers is a DateTime.
            If field.Nullable = False Then
                If field.DataType Is GetType(String) Then
                    If field.CurrentValue.ToString.Trim = String.Empty Then
                        hasError = True
                        errors.Add(New AvMissingDataException(field))
                    End If
                ElseIf field.DataType Is GetType(DateTime) Then
                    If field.CurrentValue = MyDateTime.MinValue Then
                        hasError = True
                        errors.Add(New AvInvalidDataException(field))
                    End If
                End If
            End If

            ' Validate Length
            If field.DataType Is GetType(String) Then
                ' The length check applies to every string field, nullable or not; a 101-character
                ' ToolTipText exceeds its MaxLength of 100 and adds an overflow error.
                If field.CurrentValue.ToString.Length > field.MaxLength Then
                    hasError = True
                    errors.Add(New AvDataOverflowException(field))
                End If
            End If
        Next

        If hasError = True Then
            Throw New AvValidationException("Update", TABLE_NAME, errors)
        End If
    End Sub

    ''' <summary>
    ''' Sets the starting values for a new object: 0 for the keys and integers, String.Empty for the
    ''' strings, and OriginalValue equal to CurrentValue so nothing starts out changed. MaxLength
    ''' values 30, 50 and 100 match the VarChar sizes in the parameter builders and must be kept in
    ''' step with them. MenuName and ImageIndex are the fields whose Nullable is left as the
    ''' DataField constructor set it.
    ''' </summary>
    Private Sub SetDefaults()
        _sysMenuGroupNo.CurrentValue = 0
        _sysMenuGroupNo.OriginalValue = _sysMenuGroupNo.CurrentValue
        _sysMenuGroupNo.Nullable = False
        _sysMenuGroupItemNo.CurrentValue = 0
        _sysMenuGroupItemNo.OriginalValue = _sysMenuGroupItemNo.CurrentValue
        _sysMenuGroupItemNo.Nullable = False
        _menuName.CurrentValue = String.Empty
        _menuName.OriginalValue = _menuName.CurrentValue
        _menuName.MaxLength = 30
        _menuText.CurrentValue = String.Empty
        _menuText.OriginalValue = _menuText.CurrentValue
        _menuText.Nullable = False
        _menuText.MaxLength = 50
        _toolTipText.CurrentValue = String.Empty
        _toolTipText.OriginalValue = _toolTipText.CurrentValue
        _toolTipText.Nullable = False
        _toolTipText.MaxLength = 100
        _orderNo.CurrentValue = 0
        _orderNo.OriginalValue = _orderNo.CurrentValue
        _orderNo.Nullable = False
        _menuLevel.CurrentValue = 0
        _menuLevel.OriginalValue = _menuLevel.CurrentValue
        _menuLevel.Nullable = False
        _imageIndex.CurrentValue = 0
        _imageIndex.OriginalValue = _imageIndex.CurrentValue
    End Sub

    ''' <summary>
    ''' Insert parameters take every CurrentValue, including the keys, and add a ReturnValue slot
    ''' that receives the procedure's return code.
    ''' </summary>
    Private Sub InitAddParameters(ByVal cmd As SqlCommand)
        cmd.Parameters.Add(FIELD_SYSMENUGROUPNO, SqlDbType.Int)
        cmd.Parameters(FIELD_SYSMENUGROUPNO).Value = _sysMenuGroupNo.CurrentValue
        cmd.Parameters.Add(FIELD_SYSMENUGROUPITEMNO, SqlDbType.Int)
        cmd.Parameters(FIELD_SYSMENUGROUPITEMNO).Value = _sysMenuGroupItemNo.CurrentValue
        cmd.Parameters.Add(FIELD_MENUNAME, SqlDbType.VarChar, 30)
        cmd.Parameters(FIELD_MENUNAME).Value = _menuName.CurrentValue
        cmd.Parameters.Add(FIELD_MENUTEXT, SqlDbType.VarChar, 50)
        cmd.Parameters(FIELD_MENUTEXT).Value = _menuText.CurrentValue
        cmd.Parameters.Add(FIELD_TOOLTIPTEXT, SqlDbType.VarChar, 100)
        cmd.Parameters(FIELD_TOOLTIPTEXT).Value = _toolTipText.CurrentValue
        cmd.Parameters.Add(FIELD_ORDERNO, SqlDbType.Int)
        cmd.Parameters(FIELD_ORDERNO).Value = _orderNo.CurrentValue
        cmd.Parameters.Add(FIELD_MENULEVEL, SqlDbType.Int)
        cmd.Parameters(FIELD_MENULEVEL).Value = _menuLevel.CurrentValue
        cmd.Parameters.Add(FIELD_IMAGEINDEX, SqlDbType.Int)
        cmd.Parameters(FIELD_IMAGEINDEX).Value = _imageIndex.CurrentValue

        cmd.Parameters.Add("ReturnValue", SqlDbType.Int)
        cmd.Parameters("ReturnValue").Direction = ParameterDirection.ReturnValue
    End Sub

    ''' <summary>
    ''' The non-key columns carry their current values, so the row is rewritten with the edited
    ''' data.
    ''' </summary>
    Private Sub InitUpdateParameters(ByVal cmd As SqlCommand)
        cmd.Parameters.Add(FIELD_SYSMENUGROUPNO, SqlDbType.Int)
        cmd.Parameters(FIELD_SYSMENUGROUPNO).Value = _sysMenuGroupNo.OriginalValue
        cmd.Parameters.Add(FIELD_SYSMENUGROUPITEMNO, SqlDbType.Int)
        cmd.Parameters(FIELD_SYSMENUGROUPITEMNO).Value = _sysMenuGroupItemNo.OriginalValue
        cmd.Parameters.Add(FIELD_MENUNAME, SqlDbType.VarChar, 30)
        cmd.Parameters(FIELD_MENUNAME).Value = _menuName.CurrentValue
        cmd.Parameters.Add(FIELD_MENUTEXT, SqlDbType.VarChar, 50)
        cmd.Parameters(FIELD_MENUTEXT).Value = _menuText.CurrentValue
        cmd.Parameters.Add(FIELD_TOOLTIPTEXT, SqlDbType.VarChar, 100)
        cmd.Parameters(FIELD_TOOLTIPTEXT).Value = _toolTipText.CurrentValue
        cmd.Parameters.Add(FIELD_ORDERNO, SqlDbType.Int)
        cmd.Parameters(FIELD_ORDERNO).Value = _orderNo.CurrentValue
        cmd.Parameters.Add(FIELD_MENULEVEL, SqlDbType.Int)
        cmd.Parameters(FIELD_MENULEVEL).Value = _menuLevel.CurrentValue
        cmd.Parameters.Add(FIELD_IMAGEINDEX, SqlDbType.Int)
        cmd.Parameters(FIELD_IMAGEINDEX).Value = _imageIndex.CurrentValue
    End Sub

    ''' <summary>
    ''' The delete procedure identifies the row by the current key values.
    ''' </summary>
    Private Sub InitDeleteParameters(ByVal cmd As SqlCommand)
        cmd.Parameters.Add(FIELD_SYSMENUGROUPNO, SqlDbType.Int)
        cmd.Parameters(FIELD_SYSMENUGROUPNO).Value = _sysMenuGroupNo.CurrentValue
        cmd.Parameters.Add(FIELD_SYSMENUGROUPITEMNO, SqlDbType.Int)
        cmd.Parameters(FIELD_SYSMENUGROUPITEMNO).Value = _sysMenuGroupItemNo.CurrentValue
    End Sub

#End Region

#End Region

End Class
