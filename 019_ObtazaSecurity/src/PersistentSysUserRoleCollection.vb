' Loads and deletes rows of the [SysUserRole] table, each keyed by a user id and role id pair, and
' keeps them as a typed collection. Load with no argument runs sysuserrole_SelectAll, or a text
' query such as "Select * From [SysUserRole] Order By LoginName" when a default order clause is
' set. Load with both ids runs the key lookup. New items receive the collection's server so they
' can persist themselves.
Option Strict On
Option Explicit On

Imports System
Imports Obtaza.Data.Core
Imports Obtaza.CodeBase

Public Class PersistentSysUserRoleCollection(Of T)
    Inherits BaseDataObjectCollection(Of T)

    Public Sub New(serverConnection As ServerConnection)
        MyBase.New(serverConnection)
        _tableName = "[SysUserRole]"
    End Sub

    Public Overloads Function Load() As Boolean
        Dim reader As SqlClient.SqlDataReader
        If _defaultOrderBy = String.Empty Then
            reader = _server.ExecuteProcAndReturnReader("sysuserrole_SelectAll")
        Else
            Dim textCommand As SqlClient.SqlCommand
            textCommand = DirectCast(PrepareTextCommand(String.Format("Select * From {0} {1}", _tableName, _defaultOrderBy)), SqlClient.SqlCommand)
            reader = textCommand.ExecuteReader
        End If
        Return ProcessReader(reader)
    End Function

    ''' <summary>
    ''' Unlike the parameterless Load, which returns ProcessReader's result as is, this path throws
    ''' AvLoadFailedException when ProcessReader reports failure and _throwNoDataException is set.
    ''' Otherwise it returns False.
    ''' </summary>
    Private Function ProcessDataReader(reader As SqlClient.SqlDataReader) As Boolean
        If Not ProcessReader(reader) Then
            If _throwNoDataException Then
                Throw New AvLoadFailedException(_tableName)
            End If
            Return False
        End If
        Return True
    End Function

    Public Overloads Function Load(sysUserID As Integer, sysRoleID As Integer) As Boolean
        Dim cmd As SqlClient.SqlCommand
        cmd = DirectCast(PrepareSpCommand("sysuserrole_SelectByDbKey"), SqlClient.SqlCommand)
        cmd.Parameters.Add("SysUserID", SqlDbType.Int)
        cmd.Parameters("SysUserID").Value = sysUserID
        cmd.Parameters.Add("SysRoleID", SqlDbType.Int)
        cmd.Parameters("SysRoleID").Value = sysRoleID
        
        Return ProcessDataReader(cmd.ExecuteReader)
    End Function

    ''' <summary>
    ''' Both ids are needed because a row is identified by the user and role pair. The affected-row
    ''' count stays inside this method, so callers cannot tell whether a row matched.
    ''' </summary>
    Public Overloads Sub Delete(sysUserID As Integer, sysRoleID As Integer)
        Dim cmd As SqlClient.SqlCommand
        cmd = DirectCast(PrepareSpCommand("sysuserrole_DeleteByDbKey"), SqlClient.SqlCommand)
        cmd.Parameters.Add("SysUserID", SqlDbType.Int)
        cmd.Parameters("SysUserID").Value = sysUserID
        cmd.Parameters.Add("SysRoleID", SqlDbType.Int)
        cmd.Parameters("SysRoleID").Value = sysRoleID
        
        Dim totalRows As Integer
        totalRows = cmd.ExecuteNonQuery
    End Sub

    Protected Overrides Function AddNewCore() As Object
        Dim newSysUserRole As IPersistentObject
        newSysUserRole = DirectCast(MyBase.AddNewCore(), IPersistentObject)
        newSysUserRole.DBServer = _server
        Return newSysUserRole
    End Function

End Class
