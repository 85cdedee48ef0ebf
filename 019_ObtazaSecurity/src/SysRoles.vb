' Collection of system roles on the application data server, with new items marked Added and a
' role delete that also clears the role's dependents.
Option Strict On
Option Explicit On 
Imports Obtaza.Data.Core
Public Class SysRoles
    Inherits PersistentSysRoleCollection(Of SysRole)


#Region " Constructors "

    Public Sub New()
        MyBase.New(Application.DataServer)
    End Sub

#End Region

#Region " Overrides "
    Protected Overrides Function AddNewCore() As Object
        Dim newObject As SysRole = CType(MyBase.AddNewCore(), SysRole)
        newObject.RowState = DataRowState.Added
        Return newObject
    End Function
#End Region

#Region " Methods "

    Public Sub Delete(ByVal sysRoleId As Integer)

        ' The menu groups and user memberships are removed before the role itself, all inside one
        ' transaction; any failure rolls all three back and rethrows.
        Try
            Application.DataServer.BeginTransaction()

            'Delete the MenuGroups and Remove Users from the Role
            Dim mgs As New RoleMenuGroups
            mgs.Delete(sysRoleId)
            Dim users As New UserRoles
            users.RemoveUserFromRole(sysRoleId)
            'Delete the Role
            MyBase.Delete(sysRoleId)

            Application.DataServer.Commit()
        Catch ex As Exception
            Application.DataServer.Rollback()
            Throw ex
        End Try
    End Sub

#End Region

End Class
