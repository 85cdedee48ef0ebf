' Collection of user-role links on the application data server. New items are marked Added, and
' Load fills the collection with one user's roles through a stored procedure. Two bulk deletes
' remove links, either by user or by role.
Option Strict On
Option Explicit On 
Imports Obtaza.Data.Core
Imports Obtaza.Windows.Forms
Imports System.Data.SqlClient

Public Class UserRoles
    Inherits PersistentSysUserRoleCollection(Of UserRole)


#Region " Protected Overrides "
    'Sets the row state of the new object to Added
    Protected Overrides Function AddNewCore() As Object
        Dim newObject As UserRole = CType(MyBase.AddNewCore(), UserRole)
        newObject.RowState = DataRowState.Added
        Return (newObject)
    End Function

#End Region


#Region " Public Functions "

    'Specialized load method
    Public Function Load(ByVal userId As Integer) As Boolean
        'Create the Command object and point to the Stored Proc
        Dim cmd As SqlCommand = CType(PrepareSpCommand("sysuserrole_Select"), SqlCommand)
        'Add a Parameter
        cmd.Parameters.Add("UserId", SqlDbType.Int)
        cmd.Parameters("UserId").Value = userId
        ' Run the procedure.

        Return MyBase.Load(cmd)

    End Function

#End Region

#Region " Methods "

    Public Function DeleteAll(ByVal userId As Integer) As Boolean

        ' Runs the delete-all procedure for one user through the base Load and returns its result.
        Dim cmd As SqlCommand = CType(PrepareSpCommand("sysuserrole_DeleteAllRoles"), SqlCommand)

        cmd.Parameters.Add("UserId", SqlDbType.Int)
        cmd.Parameters("UserId").Value = userId

        Return MyBase.Load(cmd)

    End Function

    ''' <summary>
    ''' Used by SysRoles.Delete inside its transaction to unlink every user from the role before the
    ''' role row is deleted; returns True whenever the command runs without error.
    ''' </summary>
    Public Function RemoveUserFromRole(ByVal roleID As Integer) As Boolean
        Dim cmd As SqlCommand = CType(PrepareSpCommand("sysuserrole_RemoveAllUserFromRole"), SqlCommand)

        cmd.Parameters.Add("RoleId", SqlDbType.Int)
        cmd.Parameters("RoleId").Value = roleID

        cmd.ExecuteNonQuery()
        Return True
    End Function
#End Region


#Region " Constructor "

    Public Sub New()
        MyBase.New(Application.DataServer)
    End Sub
#End Region

End Class
