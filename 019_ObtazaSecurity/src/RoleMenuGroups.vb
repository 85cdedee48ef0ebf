Option Strict On
Option Explicit On 
Imports System.Data.SqlClient
Imports Obtaza.Data.Core
''' <summary>
''' Menu groups assigned to roles, always working through Application.DataServer.
''' </summary>
Public Class RoleMenuGroups
    Inherits PersistentSysRoleMenuGroupCollection(Of RoleMenuGroup)


#Region " Constructors "


    Public Sub New()
        MyBase.New(Application.DataServer)
    End Sub

#End Region


#Region " Overrides "
    Protected Overrides Function AddNewCore() As Object
        Dim newObject As RoleMenuGroup = CType(MyBase.AddNewCore(), RoleMenuGroup)
        ' New items are marked Added so that saving them inserts rows instead of updating.
        newObject.RowState = DataRowState.Added
        Return newObject
    End Function
#End Region

#Region " Methods "

    ''' <summary>
    ''' Fills the collection with the menu groups of one role and returns what ProcessReader
    ''' reports.
    ''' </summary>
    Public Function Load(ByVal roleId As Integer) As Boolean
        'Create the Command object and point to the Stored Proc
        Dim cmd As SqlCommand = CType(PrepareSpCommand("sysrolemenugroup_Select"), SqlCommand)
        'Add a Parameter
        cmd.Parameters.Add("RoleId", SqlDbType.Int)
        cmd.Parameters("RoleId").Value = roleId
        ' Run the procedure.
        Return ProcessReader(cmd.ExecuteReader)
    End Function

    ''' <summary>
    ''' Deletes all the Members of the Role
    ''' </summary>
    ''' <param name="sysRoleId">Identifier of the Role </param>
    Public Sub Delete(ByVal sysRoleId As Integer)
        'Create the Command object and point to the Stored Proc
        Dim cmd As SqlCommand = CType(PrepareSpCommand("sysrolemenugroup_DeleteAll"), SqlCommand)
        'Add a Parameter
        cmd.Parameters.Add("SysRoleId", SqlDbType.Int)
        ' Every menu group of the role is removed, not only those held in this collection.
        cmd.Parameters("SysRoleId").Value = sysRoleId
        'Execute the code
        cmd.ExecuteNonQuery()
    End Sub

#End Region

End Class
