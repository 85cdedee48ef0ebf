' Loads and deletes [SysRoleMenuItem] rows by calling stored procedures, with a full-table load
' and a load or delete by the three-part key of role id, menu group number and menu item number.
' Keyed commands are built by hand on the server's active connection and transaction, and new
' items get the collection's server through AddNewCore.
Imports System.Data.SqlClient
Imports Obtaza.Data.Core

Public Class PersistentSysRoleMenuItemCollection(Of T)
    Inherits BaseDataObjectCollection(Of T)

    Sub New(ByVal serverConnection As ServerConnection)
        MyBase.New(serverConnection)

        _tableName = "[SysRoleMenuItem]"

    End Sub


    ''' <summary>
    ''' Parameterless constructor that sets neither a table name nor a server connection.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Always uses the select-all stored procedure, with no ordering option and no exception when
    ''' no rows come back.
    ''' </summary>
    Public Function Load() As Boolean

        Dim _local As SqlDataReader
        _local = _server.ExecuteProcAndReturnReader("sysrolemenuitem_SelectAll")
        Return ProcessReader(_local)

    End Function
    Public Function Load(ByVal sysRoleId As Int32, ByVal sysMenuGroupNo As Int32, ByVal sysMenuItemNo As Int32) As Boolean

        Dim _local As New SqlCommand
        Dim _result As SqlDataReader

        _local.CommandType = CommandType.StoredProcedure
        _local.CommandText = "sysrolemenuitem_SelectByDbKey"
        _local.Connection = _server.ActiveConnection
        ' Enlisting in the active transaction lets this read see rows that uncommitted work in the
        ' same transaction has written.
        _local.Transaction = _server.ActiveTransaction

        _local.Parameters.Add("SysRoleId", SqlDbType.Int).Value = sysRoleId
        _local.Parameters.Add("SysMenuGroupNo", SqlDbType.Int).Value = sysMenuGroupNo
        _local.Parameters.Add("SysMenuItemNo", SqlDbType.Int).Value = sysMenuItemNo
        _result = _local.ExecuteReader
        ' The result is whatever ProcessReader reports, so a missing key gives False rather than
        ' an exception.
        Return ProcessReader(_result)

    End Function
    ''' <summary>
    ''' Deletes immediately on the active connection and transaction, and the affected row count is
    ''' kept only in a local variable.
    ''' </summary>
    Public Sub Delete(ByVal sysRoleId As Int32, ByVal sysMenuGroupNo As Int32, ByVal sysMenuItemNo As Int32)

        Dim _local As New SqlCommand
        Dim _rows As Int32

        _local.CommandType = CommandType.StoredProcedure
        _local.CommandText = "sysrolemenuitem_DeleteByDbKey"
        _local.Connection = _server.ActiveConnection
        _local.Transaction = _server.ActiveTransaction

        _local.Parameters.Add("SysRoleId", SqlDbType.Int).Value = sysRoleId
        _local.Parameters.Add("SysMenuGroupNo", SqlDbType.Int).Value = sysMenuGroupNo
        _local.Parameters.Add("SysMenuItemNo", SqlDbType.Int).Value = sysMenuItemNo
        _rows = _local.ExecuteNonQuery

    End Sub
    ''' <summary>
    ''' New items receive this collection's server so they can persist themselves later.
    ''' </summary>
    Protected Overrides Function AddNewCore() As Object
        Dim _obj As IPersistentObject
        _obj = CType(MyBase.AddNewCore, IPersistentObject)
        _obj.DBServer = _server
        Return _obj

    End Function
End Class
