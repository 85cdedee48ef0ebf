' Loads and deletes rows of the [SysUser] table through a server connection and keeps them as a
' typed collection. Load with no argument runs the sysuser_SelectAll procedure, or a text query
' when a default order clause is set. Load with an id runs sysuser_SelectByDbKey and can throw
' when nothing comes back. Items added through the collection are given the collection's server so
' they can persist themselves.
Option Strict On
Option Explicit On

Imports System
Imports Obtaza.Data.Core
Imports Obtaza.CodeBase

Public Class PersistentSysUserCollection(Of T)
    Inherits BaseDataObjectCollection(Of T)

    Public Sub New(serverConnection As ServerConnection)
        MyBase.New(serverConnection)
        _tableName = "[SysUser]"
    End Sub

    Public Overloads Function Load() As Boolean
        Dim reader As SqlClient.SqlDataReader
        ' An empty order clause selects the stored procedure. Otherwise the clause text is placed
        ' verbatim after the table name, so it must be a complete clause that begins with Order
        ' By.
        If _defaultOrderBy = String.Empty Then
            reader = _server.ExecuteProcAndReturnReader("sysuser_SelectAll")
        Else
            Dim textCommand As SqlClient.SqlCommand
            textCommand = DirectCast(PrepareTextCommand(String.Format("Select * From {0} {1}", _tableName, _defaultOrderBy)), SqlClient.SqlCommand)
            reader = textCommand.ExecuteReader
        End If
        Return ProcessReader(reader)
    End Function

    Private Function ProcessDataReader(reader As SqlClient.SqlDataReader) As Boolean
        If Not ProcessReader(reader) Then
            If _throwNoDataException Then
                Throw New AvLoadFailedException(_tableName)
            End If
            Return False
        End If
        Return True
    End Function

    Public Overloads Function Load(sysUserId As Integer) As Boolean
        Dim cmd As SqlClient.SqlCommand
        cmd = DirectCast(PrepareSpCommand("sysuser_SelectByDbKey"), SqlClient.SqlCommand)
        cmd.Parameters.Add("SysUserId", SqlDbType.Int)
        cmd.Parameters("SysUserId").Value = sysUserId
        
        Return ProcessDataReader(cmd.ExecuteReader)
    End Function

    Public Overloads Sub Delete(sysUserId As Integer)
        Dim cmd As SqlClient.SqlCommand
        cmd = DirectCast(PrepareSpCommand("sysuser_DeleteByDbKey"), SqlClient.SqlCommand)
        cmd.Parameters.Add("SysUserId", SqlDbType.Int)
        cmd.Parameters("SysUserId").Value = sysUserId
        
        Dim totalRows As Integer
        totalRows = cmd.ExecuteNonQuery
    End Sub

    Protected Overrides Function AddNewCore() As Object
        Dim newSysUser As IPersistentObject
        ' Items of T must implement IPersistentObject, or this cast throws InvalidCastException.
        newSysUser = DirectCast(MyBase.AddNewCore(), IPersistentObject)
        newSysUser.DBServer = _server
        Return newSysUser
    End Function

End Class
