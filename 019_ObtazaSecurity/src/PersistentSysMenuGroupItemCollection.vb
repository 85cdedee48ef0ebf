' Loads and deletes [SysMenuGroupItem] rows as a typed collection bound to a ServerConnection.
' Each load passes a SqlDataReader to the inherited ProcessReader; the reader comes from the
' select-all procedure, from a text query when a default ordering is set, or from the
' select-by-key procedure. New items created by the base class are given the collection's server.
Imports Obtaza.Data.Core
Imports System.Data.SqlClient

Public Class PersistentSysMenuGroupItemCollection(Of T)
    Inherits BaseDataObjectCollection(Of T)

    Public Sub New(ByVal serverConnection As ServerConnection)
        MyBase.New(serverConnection)
        _tableName = "[SysMenuGroupItem]"
    End Sub

    Public Function Load() As Boolean
        Dim reader As SqlDataReader

        ' With no default ordering, the select-all procedure is used. Otherwise a text query is
        ' built: for example, _defaultOrderBy "Order By OrderNo" gives "Select * From
        ' [SysMenuGroupItem] Order By OrderNo".
        If _defaultOrderBy = String.Empty Then
            reader = _server.ExecuteProcAndReturnReader("sysmenugroupitem_SelectAll")
        Else
            Dim cmd As SqlCommand = PrepareTextCommand(String.Format("Select * From {0} {1}", _tableName, _defaultOrderBy))
            reader = cmd.ExecuteReader()
        End If

        Return ProcessReader(reader)
    End Function

    ''' <summary>
    ''' Turns a False result from ProcessReader into AvLoadFailedException when
    ''' _throwNoDataException is set, and otherwise returns False.
    ''' </summary>
    Private Function ProcessDataReader(ByVal reader As SqlDataReader) As Boolean
        If ProcessReader(reader) = False Then
            If _throwNoDataException = True Then
                Throw New AvLoadFailedException(_tableName)
            Else
                Return False
            End If
        Else
            Return True
        End If
    End Function

    Public Function Load(ByVal sysMenuGroupNo As Int32, _
                            ByVal sysMenuGroupItemNo As Int32) As Boolean
        Dim cmd As SqlCommand = PrepareSpCommand("sysmenugroupitem_SelectByDbKey")
        cmd.Parameters.Add("SysMenuGroupNo", SqlDbType.Int)
        cmd.Parameters("SysMenuGroupNo").Value = sysMenuGroupNo
        cmd.Parameters.Add("SysMenuGroupItemNo", SqlDbType.Int)
        cmd.Parameters("SysMenuGroupItemNo").Value = sysMenuGroupItemNo

        Return ProcessDataReader(cmd.ExecuteReader())
    End Function

    ''' <summary>
    ''' Deletes by key directly in the database; the affected row count goes into retVal and is not
    ''' read.
    ''' </summary>
    Public Sub Delete(ByVal sysMenuGroupNo As Int32, _
                        ByVal sysMenuGroupItemNo As Int32)
        Dim cmd As SqlCommand = PrepareSpCommand("sysmenugroupitem_DeleteByDbKey")
        cmd.Parameters.Add("SysMenuGroupNo", SqlDbType.Int)
        cmd.Parameters("SysMenuGroupNo").Value = sysMenuGroupNo
        cmd.Parameters.Add("SysMenuGroupItemNo", SqlDbType.Int)
        cmd.Parameters("SysMenuGroupItemNo").Value = sysMenuGroupItemNo

        Dim retVal As Integer = cmd.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' The new item receives this collection's server as its DBServer.
    ''' </summary>
    Protected Overrides Function AddNewCore() As Object
        Dim item As IPersistentObject
        item = MyBase.AddNewCore()
        item.DBServer = _server
        Return item
    End Function

End Class
