' Reads a role's menu group items through the sysrolemenugroupitem_Select stored procedure and
' adds the menu's text, name and tooltip to each RoleMenuGroupItem row.
' RoleMenuGroupItemViews.Load builds the command with RoleId and GroupNo parameters, executes it
' and returns the result of the inherited ProcessReader for the open reader.
' RoleMenuGroupItemView.Populate fills its three extra fields, then passes the same reader row to
' the base class.
Imports Obtaza.Data.Core

Namespace Views
''' <summary>
''' ModuleEntityName	: Views..RoleMenuGroupItemViews
''' Table				: Views.RoleMenuGroupItem
''' Description			: MenuGroupItemRole Collection
''' </summary>
Public Class RoleMenuGroupItemView
    Inherits RoleMenuGroupItem

    ''' <summary>
    ''' The three display fields start as empty strings, so the read-only properties return empty
    ''' text rather than Nothing until Populate runs.
    ''' </summary>
    Private _menuText As String = String.Empty
    Private _menuName As String = String.Empty
    Private _toolTipText As String = String.Empty

    Public Sub New()
        'no code required
    End Sub
    Public ReadOnly Property MenuText() As String
        Get
            Return _menuText
        End Get
    End Property

    Public ReadOnly Property ToolTipText() As String
        Get
            Return _toolTipText
        End Get
    End Property


    Public ReadOnly Property MenuName() As String
        Get
            Return _menuName
        End Get
    End Property

    Protected Overrides Sub Populate(ByVal reader As System.Data.SqlClient.SqlDataReader)
        ' CType needs each column to hold a string, so a DBNull value in MenuText, MenuName or
        ' ToolTipText raises InvalidCastException here, before the base class reads the row.
        _menuText = CType(reader("MenuText"), String)
        _menuName = CType(reader("MenuName"), String)
        _toolTipText = CType(reader("ToolTipText"), String)
        MyBase.Populate(reader)
    End Sub
End Class



''' <summary>
''' ModuleEntityName	: Views..RoleMenuGroupItemViews
''' Table				: Views.RoleMenuGroupItem
''' Description			: MenuGroupItemRole Collection
''' </summary>
Public Class RoleMenuGroupItemViews
    Inherits PersistentSysRoleMenuGroupItemCollection(Of RoleMenuGroupItemView)

    Public Function Load(ByVal roleId As Integer, ByVal groupNo As Integer) As Boolean
        Dim cmd As System.Data.SqlClient.SqlCommand
        cmd = CType(PrepareSpCommand("sysrolemenugroupitem_Select"), SqlClient.SqlCommand)

        cmd.Parameters.Add("RoleId", SqlDbType.Int)
        cmd.Parameters("RoleId").Value = roleId

        cmd.Parameters.Add("GroupNo", SqlDbType.Int)
        cmd.Parameters("GroupNo").Value = groupNo

        Return ProcessReader(cmd.ExecuteReader())
    End Function

    Public Sub New()
        MyBase.New(Application.DataServer)
    End Sub
End Class
End Namespace
