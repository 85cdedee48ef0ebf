' Maps one SysMenuGroup row onto six typed DataField objects and saves it through stored
' procedures. The constructor registers the fields in the base list, then sets defaults,
' nullability and string limits. Populate overwrites those values from a reader and marks the row
' Unchanged. Property setters report changes through DataStateChanged, and Update uses the
' resulting row state to choose insert, update or delete, validating all registered fields before
' an insert or update.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Collections.Generic

Imports Obtaza.CodeBase
Imports Obtaza.Data.Core

Public Class PersistentSysMenuGroup
	Inherits BaseDataObject

	Public Const TABLE_NAME As String = "[SysMenuGroup]"

	Public Const FIELD_SYSMENUGROUPNO As String = "SysMenuGroupNo"
	Public Const FIELD_MENUNAME As String = "MenuName"
	Public Const FIELD_MENUTEXT As String = "MenuText"
	Public Const FIELD_TOOLTIPTEXT As String = "ToolTipText"
	Public Const FIELD_ORDERNO As String = "OrderNo"
	Public Const FIELD_IMAGEINDEX As String = "ImageIndex"

	Protected _sysMenuGroupNo As New DataField(FIELD_SYSMENUGROUPNO, GetType(Integer), True)
	Protected _menuName As New DataField(FIELD_MENUNAME, GetType(String), False)
	Protected _menuText As New DataField(FIELD_MENUTEXT, GetType(String), False)
	Protected _toolTipText As New DataField(FIELD_TOOLTIPTEXT, GetType(String), False)
	Protected _orderNo As New DataField(FIELD_ORDERNO, GetType(Integer), False)
	Protected _imageIndex As New DataField(FIELD_IMAGEINDEX, GetType(Integer), False)


	''' <summary>
	''' Field initializers have already built the DataField objects, so registration and then
	''' defaults can run on them here.
	''' </summary>
	Public Sub New()
		InitializeDataFieldCollection()
		SetDefaults()
	End Sub

	Public Property SysMenuGroupNo() As Integer
		Get
			Return CInt(_sysMenuGroupNo.CurrentValue)
		End Get
		Set(ByVal Value As Integer)
			' The row is reported Modified only when the value differs, but IsDirty is set on
			' every assignment, so writing back the same value still marks the field dirty without
			' changing the row state.
			If _sysMenuGroupNo.CurrentValue <> Value Then
				DataStateChanged(DataRowState.Modified, FIELD_SYSMENUGROUPNO)
			End If
			_sysMenuGroupNo.CurrentValue = Value
			_sysMenuGroupNo.IsDirty = True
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
	Public Property OrderNo() As Integer
		Get
			Return CInt(_orderNo.CurrentValue)
		End Get
		Set(ByVal Value As Integer)
			If _orderNo.CurrentValue <> Value Then
				DataStateChanged(DataRowState.Modified, FIELD_ORDERNO)
			End If
			_orderNo.CurrentValue = Value
			_orderNo.IsDirty = True
		End Set
	End Property
	Public Property ImageIndex() As Integer
		Get
			Return CInt(_imageIndex.CurrentValue)
		End Get
		Set(ByVal Value As Integer)
			If _imageIndex.CurrentValue <> Value Then
				DataStateChanged(DataRowState.Modified, FIELD_IMAGEINDEX)
			End If
			_imageIndex.CurrentValue = Value
			_imageIndex.IsDirty = True
		End Set
	End Property

	''' <summary>
	''' Columns that are DBNull keep the values from SetDefaults. Current and original values both
	''' come from the reader, so a freshly loaded field shows no pending change. The row state is
	''' reset to Unchanged whatever the setters did before.
	''' </summary>
	Protected Overloads Overrides Sub Populate(ByVal reader As SqlDataReader)

		If Not IsDBNull(reader.Item(FIELD_SYSMENUGROUPNO)) Then
			Me._sysMenuGroupNo.CurrentValue = reader.Item(FIELD_SYSMENUGROUPNO)
			Me._sysMenuGroupNo.OriginalValue = reader.Item(FIELD_SYSMENUGROUPNO)
		End If
		If Not IsDBNull(reader.Item(FIELD_MENUNAME)) Then
			Me._menuName.CurrentValue = reader.Item(FIELD_MENUNAME)
			Me._menuName.OriginalValue = reader.Item(FIELD_MENUNAME)
		End If
		If Not IsDBNull(reader.Item(FIELD_MENUTEXT)) Then
			Me._menuText.CurrentValue = reader.Item(FIELD_MENUTEXT)
			Me._menuText.OriginalValue = reader.Item(FIELD_MENUTEXT)
		End If
		If Not IsDBNull(reader.Item(FIELD_TOOLTIPTEXT)) Then
			Me._toolTipText.CurrentValue = reader.Item(FIELD_TOOLTIPTEXT)
			Me._toolTipText.OriginalValue = reader.Item(FIELD_TOOLTIPTEXT)
		End If
		If Not IsDBNull(reader.Item(FIELD_ORDERNO)) Then
			Me._orderNo.CurrentValue = reader.Item(FIELD_ORDERNO)
			Me._orderNo.OriginalValue = reader.Item(FIELD_ORDERNO)
		End If
		If Not IsDBNull(reader.Item(FIELD_IMAGEINDEX)) Then
			Me._imageIndex.CurrentValue = reader.Item(FIELD_IMAGEINDEX)
			Me._imageIndex.OriginalValue = reader.Item(FIELD_IMAGEINDEX)
		End If

		MyBase._dataRowState = DataRowState.Unchanged
	End Sub

	Public Overrides Sub Update()

		' Updates this row to the current Database
		If MyBase._dataRowState = DataRowState.Unchanged Then Return
		' The command joins the connection's active transaction, so this write commits or rolls
		' back together with other work on that transaction.
		Using cmd As New SqlCommand
			cmd.Connection = DirectCast(_serverConnection.ActiveConnection, SqlConnection)
			cmd.CommandType = CommandType.StoredProcedure
			cmd.Transaction = _serverConnection.ActiveTransaction

			' Inserts and updates are validated before any parameter is built, so a failed check
			' throws before the database is touched; deletes skip validation and send only
			' SysMenuGroupNo.
			If MyBase._dataRowState = DataRowState.Added Then
				ValidateField()
				cmd.CommandText = "sysmenugroup_Insert"
				Me.InitAddParameters(cmd)
			ElseIf MyBase._dataRowState = DataRowState.Modified Then
				ValidateField()
				cmd.CommandText = "sysmenugroup_Update"
				Me.InitUpdateParameters(cmd)
			ElseIf MyBase._dataRowState = DataRowState.Deleted Then
				cmd.CommandText = "sysmenugroup_DeleteByDbKey"
				Me.InitDeleteParameters(cmd)
			End If

			' If this call throws, the reset below is skipped and the row keeps its pending state,
			' so Update can be retried.
			cmd.ExecuteNonQuery()
		End Using
		MyBase._dataRowState = DataRowState.Unchanged

	End Sub

	''' <summary>
	''' Every field enters the base list through this hook; an override that does not add a field
	''' leaves it out of ValidateField.
	''' </summary>
	Protected Overridable Sub OnAddingDataFieldToCollection(ByVal field As Obtaza.Data.Core.DataField)
		MyBase._fields.Add(field)
	End Sub

	Protected Sub InitializeDataFieldCollection()

		OnAddingDataFieldToCollection(Me._sysMenuGroupNo)
		OnAddingDataFieldToCollection(Me._menuName)
		OnAddingDataFieldToCollection(Me._menuText)
		OnAddingDataFieldToCollection(Me._toolTipText)
		OnAddingDataFieldToCollection(Me._orderNo)
		OnAddingDataFieldToCollection(Me._imageIndex)

	End Sub

	''' <summary>
	''' Checks every registered field and collects all failures before throwing a single
	''' AvValidationException. Non-nullable strings that are empty or whitespace count as missing,
	''' non-nullable DateTime fields equal to MyDateTime.MinValue count as invalid, and any string
	''' longer than its MaxLength counts as overflow. For example, MenuText "   " and a 31-character
	''' MenuName (limit 30) give two entries. Non-nullable Integer fields are never rejected, so
	''' SysMenuGroupNo 0 passes.
	''' </summary>
	Protected Overridable Sub ValidateField()

		' Do we have the appropriate type of data?
		Dim hasErrors As Boolean = False
		Dim avExceptions As New List(Of AvDataException)
		Dim field As Obtaza.Data.Core.DataField
		For Each field In MyBase._fields

			If Not field.Nullable Then
				If field.DataType Is GetType(String) Then
					If field.CurrentValue.ToString.Trim = String.Empty Then
						hasErrors = True
						avExceptions.Add(New AvMissingDataException(field))
					End If
				Else
					If field.DataType Is GetType(DateTime) Then
						If field.CurrentValue = MyDateTime.MinValue Then
							hasErrors = True
							avExceptions.Add(New AvInvalidDataException(field))
						End If
					End If
				End If
			End If
			If field.DataType Is GetType(String) Then
				If (field.CurrentValue.ToString.Length > field.MaxLength) Then
					hasErrors = True
					avExceptions.Add(New AvDataOverflowException(field))
				End If
			End If
		Next
		If hasErrors Then
			Throw New Obtaza.Data.Core.AvValidationException("Update", TABLE_NAME, avExceptions)
		End If

	End Sub

	''' <summary>
	''' Gives each field a starting value and copies it to the original, so a new object shows no
	''' change. MenuText is the only string whose Nullable is set to False here, so it must be
	''' filled before saving. The limits 30, 50 and 100 match the VarChar sizes of the procedure
	''' parameters.
	''' </summary>
	Private Sub SetDefaults()

		Me._sysMenuGroupNo.CurrentValue = 0
		Me._sysMenuGroupNo.OriginalValue = Me._sysMenuGroupNo.CurrentValue
			Me._sysMenuGroupNo.Nullable = False
		Me._menuName.CurrentValue = String.Empty
		Me._menuName.OriginalValue = Me._menuName.CurrentValue
			Me._menuName.MaxLength = 30
		Me._menuText.CurrentValue = String.Empty
		Me._menuText.OriginalValue = Me._menuText.CurrentValue
			Me._menuText.Nullable = False
			Me._menuText.MaxLength = 50
		Me._toolTipText.CurrentValue = String.Empty
		Me._toolTipText.OriginalValue = Me._toolTipText.CurrentValue
			Me._toolTipText.MaxLength = 100
		Me._orderNo.CurrentValue = 0
		Me._orderNo.OriginalValue = Me._orderNo.CurrentValue
		Me._imageIndex.CurrentValue = 0
		Me._imageIndex.OriginalValue = Me._imageIndex.CurrentValue

	End Sub

	''' <summary>
	''' Sends all six current values to the insert procedure and declares an Int parameter that
	''' receives the procedure's return code after execution.
	''' </summary>
	Private Sub InitAddParameters(ByVal cmd As SqlCommand)

		cmd.Parameters.Add(FIELD_SYSMENUGROUPNO, SqlDbType.Int)
		cmd.Parameters.Item(FIELD_SYSMENUGROUPNO).Value = Me._sysMenuGroupNo.CurrentValue
		cmd.Parameters.Add(FIELD_MENUNAME, SqlDbType.VarChar, 30)
		cmd.Parameters.Item(FIELD_MENUNAME).Value = Me._menuName.CurrentValue
		cmd.Parameters.Add(FIELD_MENUTEXT, SqlDbType.VarChar, 50)
		cmd.Parameters.Item(FIELD_MENUTEXT).Value = Me._menuText.CurrentValue
		cmd.Parameters.Add(FIELD_TOOLTIPTEXT, SqlDbType.VarChar, 100)
		cmd.Parameters.Item(FIELD_TOOLTIPTEXT).Value = Me._toolTipText.CurrentValue
		cmd.Parameters.Add(FIELD_ORDERNO, SqlDbType.Int)
		cmd.Parameters.Item(FIELD_ORDERNO).Value = Me._orderNo.CurrentValue
		cmd.Parameters.Add(FIELD_IMAGEINDEX, SqlDbType.Int)
		cmd.Parameters.Item(FIELD_IMAGEINDEX).Value = Me._imageIndex.CurrentValue

		' return value parameter
		cmd.Parameters.Add("ReturnValue", SqlDbType.Int)
		cmd.Parameters.Item("ReturnValue").Direction = ParameterDirection.ReturnValue

	End Sub
	''' <summary>
	''' Sends the same six values as the insert, without the return-value parameter.
	''' </summary>
	Private Sub InitUpdateParameters(ByVal cmd As SqlCommand)
		cmd.Parameters.Add(FIELD_SYSMENUGROUPNO, SqlDbType.Int)
		cmd.Parameters.Item(FIELD_SYSMENUGROUPNO).Value = Me._sysMenuGroupNo.CurrentValue
		cmd.Parameters.Add(FIELD_MENUNAME, SqlDbType.VarChar, 30)
		cmd.Parameters.Item(FIELD_MENUNAME).Value = Me._menuName.CurrentValue
		cmd.Parameters.Add(FIELD_MENUTEXT, SqlDbType.VarChar, 50)
		cmd.Parameters.Item(FIELD_MENUTEXT).Value = Me._menuText.CurrentValue
		cmd.Parameters.Add(FIELD_TOOLTIPTEXT, SqlDbType.VarChar, 100)
		cmd.Parameters.Item(FIELD_TOOLTIPTEXT).Value = Me._toolTipText.CurrentValue
		cmd.Parameters.Add(FIELD_ORDERNO, SqlDbType.Int)
		cmd.Parameters.Item(FIELD_ORDERNO).Value = Me._orderNo.CurrentValue
		cmd.Parameters.Add(FIELD_IMAGEINDEX, SqlDbType.Int)
		cmd.Parameters.Item(FIELD_IMAGEINDEX).Value = Me._imageIndex.CurrentValue

	End Sub
	''' <summary>
	''' Passes only SysMenuGroupNo, the same single parameter that the collection's Delete sends.
	''' </summary>
	Private Sub InitDeleteParameters(ByVal cmd As SqlCommand)
		cmd.Parameters.Add(FIELD_SYSMENUGROUPNO, SqlDbType.Int)
		cmd.Parameters.Item(FIELD_SYSMENUGROUPNO).Value = Me._sysMenuGroupNo.CurrentValue
	End Sub


End Class
