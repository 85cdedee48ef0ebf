' Loads and deletes [SysRoleMenuGroupItem] rows in bulk, through stored procedures or, when a
' default ordering is set, a text query. Readers are handed to the inherited ProcessReader, and
' new items created through AddNewCore receive this collection's server so they can save
' themselves later.
Imports System.Data.SqlClient
Imports Obtaza.Data.Core

Public Class PersistentSysRoleMenuGroupItemCollection(Of T)
    Inherits BaseDataObjectCollection(Of T)


    Sub New(ByVal serverConnection As ServerConnection)
        MyBase.New(serverConnection)

        _tableName = "[SysRoleMenuGroupItem]"

    End Sub
    Public Function Load() As Boolean

        ' Without a default ordering the select-all stored procedure is used; otherwise a text
        ' query adds the ORDER BY clause, for example "Select * From [SysRoleMenuGroupItem] Order
        ' By SysRoleId".
        If _defaultOrderBy = String.Empty Then
            Return ProcessReader(_server.ExecuteProcAndReturnReader("sysrolemenugroupitem_SelectAll"))
        Else
            Return ProcessReader(PrepareTextCommand(String.Format("Select * From {0} {1}", _tableName, _defaultOrderBy)).ExecuteReader())
        End If
    End Function
    ''' <summary>
    ''' Wraps ProcessReader so that loading no data throws AvLoadFailedException when
    ''' _throwNoDataException is set and returns False otherwise.
    ''' </summary>
    Private Function ProcessDataReader(ByVal reader As SqlDataReader) As Boolean
        If Not ProcessReader(reader) Then
            If _throwNoDataException Then
                Throw New AvLoadFailedException(_tableName)
            End If
            Return False
        Else
            Return True
        End If

    End Function
    ''' <summary>
    ''' Loads the one row matching the full three-part key, and because it goes through
    ''' ProcessDataReader it can throw when the row is missing.
    ''' </summary>
    Public Function Load(ByVal sysRoleId As Int32, ByVal sysMenuGroupNo As Int32, ByVal sysMenuGroupItemNo As Int32) As Boolean

        Dim _local As SqlCommand = PrepareSpCommand("sysrolemenugroupitem_SelectByDbKey")
        _local.Parameters.Add("SysRoleId", SqlDbType.Int).Value = sysRoleId
        _local.Parameters.Add("SysMenuGroupNo", SqlDbType.Int).Value = sysMenuGroupNo
        _local.Parameters.Add("SysMenuGroupItemNo", SqlDbType.Int).Value = sysMenuGroupItemNo
        Return ProcessDataReader(_local.ExecuteReader)

    End Function
    ''' <summary>
    ''' Deletes the row directly in the database without going through an item object, and the
    ''' affected row count is stored but not returned.
    ''' </summary>
    Public Sub Delete(ByVal sysRoleId As Int32, ByVal sysMenuGroupNo As Int32, ByVal sysMenuGroupItemNo As Int32)

        Dim _local As SqlCommand
        Dim _rows As Int32

        _local = PrepareSpCommand("sysrolemenugroupitem_DeleteByDbKey")
        _local.Parameters.Add("SysRoleId", SqlDbType.Int).Value = sysRoleId
        _local.Parameters.Add("SysMenuGroupNo", SqlDbType.Int).Value = sysMenuGroupNo
        _local.Parameters.Add("SysMenuGroupItemNo", SqlDbType.Int).Value = sysMenuGroupItemNo
        _rows = _local.ExecuteNonQuery

    End Sub
    ''' <summary>
    ''' Each new item receives this collection's server, which it needs before its own Update can
    ''' run.
    ''' </summary>
    Protected Overrides Function AddNewCore() As Object
        Dim _obj As IPersistentObject
        _obj = CType(MyBase.AddNewCore, IPersistentObject)
        _obj.DBServer = _server
        Return _obj

    End Function
End Class
