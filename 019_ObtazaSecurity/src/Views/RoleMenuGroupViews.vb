' Reads the menu groups granted to a role through the sysrolemenugroup_Select stored procedure and
' extends each RoleMenuGroup row with display text, menu name and tooltip. RoleMenuGroupViews.Load
' passes a single RoleId parameter, executes the command and returns the result of the inherited
' ProcessReader for the open reader. RoleMenuGroupView.Populate copies its three columns, then
' lets the base class read the rest of the row.
Imports Obtaza.Data.Core
Namespace Views
''' <summary>
''' ModuleEntityName	: Views.RoleMenuGroupViews
''' Table				: Views.RoleMenuGroup
''' Description			: RoleMenuGroup Collection
''' </summary>
Public Class RoleMenuGroupView
    Inherits RoleMenuGroup

    ''' <summary>
    ''' With empty defaults, the properties never return Nothing on an instance that has not been
    ''' populated.
    ''' </summary>
    Private _menuText As String = String.Empty
    Private _toolTipText As String = String.Empty
    Private _menuName As String = String.Empty

    Public Sub New()
    End Sub
    Public ReadOnly Property MenuText() As String
        Get
            Return _menuText
        End Get
    End Property

    Public ReadOnly Property MenuName() As String
        Get
            Return _menuName
        End Get
    End Property

    Public ReadOnly Property ToolTipText() As String
        Get
            Return _toolTipText
        End Get
    End Property

    Protected Overrides Sub Populate(ByVal reader As System.Data.SqlClient.SqlDataReader)
        ' A DBNull in any of these three columns makes CType throw, so the procedure must return
        ' text in each one.
        _menuText = CType(reader("MenuText"), String)
        _toolTipText = CType(reader("ToolTipText"), String)
        _menuName = CType(reader("MenuName"), String)
        MyBase.Populate(reader)
    End Sub
End Class

''' <summary>
''' ModuleEntityName	: Views.RoleMenuGroupViews
''' Table				: Views.RoleMenuGroup
''' Description			: RoleMenuGroup Collection
''' </summary>
Public Class RoleMenuGroupViews
    Inherits PersistentSysRoleMenuGroupCollection(Of RoleMenuGroupView)

    Public Function Load(ByVal roleId As Integer) As Boolean
        Dim cmd As System.Data.SqlClient.SqlCommand
        cmd = CType(PrepareSpCommand("sysrolemenugroup_Select"), SqlClient.SqlCommand)

        cmd.Parameters.Add("RoleId", SqlDbType.Int)
        cmd.Parameters("RoleId").Value = roleId

        Return ProcessReader(cmd.ExecuteReader())
    End Function

    Public Sub New()
        MyBase.New(Application.DataServer)
    End Sub
End Class
End Namespace
