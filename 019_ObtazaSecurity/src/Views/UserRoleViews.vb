' Lists the roles assigned to a user and adds each role's name to the inherited UserRole data.
' UserRoleViews.Load sends the user id to sysuserrole_Select and hands the command to the base
' Load, returning that call's Boolean result.
Imports Obtaza.Data.Core
Namespace Views
''' <summary>
''' ModuleEntityName	: Views.UserRoleViews
''' Table			: Views.UserRole
''' Description		: UserRole Collection
''' </summary>
Public Class UserRoleView
    Inherits UserRole

    Private _roleName As String = String.Empty
    Public ReadOnly Property RoleName() As String
        Get
            Return _roleName
        End Get
    End Property

    Protected Overrides Sub Populate(ByVal reader As System.Data.SqlClient.SqlDataReader)
        ' Any failure reading RoleName, such as a missing column or a DBNull value, is ignored.
        ' The name stays empty and the base class still populates the row.
        Try
            _roleName = CType(reader("RoleName"), String)
        Catch ex As Exception
        End Try

        MyBase.Populate(reader)

    End Sub
End Class

''' <summary>
''' ModuleEntityName	: Views.UserRoleViews
''' Table			: Views.UserRole
''' Description		: UserRole Collection
''' </summary>
Public Class UserRoleViews
    Inherits PersistentSysUserRoleCollection(Of UserRoleView)

    Public Function Load(ByVal userId As Integer) As Boolean
        Dim cmd As System.Data.SqlClient.SqlCommand
        cmd = CType(PrepareSpCommand("sysuserrole_Select"), SqlClient.SqlCommand)

        cmd.Parameters.Add("UserId", SqlDbType.Int)
        cmd.Parameters("UserId").Value = userId

        Return MyBase.Load(cmd)
    End Function

    Public Sub New()
        MyBase.New(Application.DataServer)
    End Sub
End Class
End Namespace
