' Reads rows of the SysCompany table into a typed collection through the base class's server
' connection and reader processing, and deletes a row by key. New items from AddNewCore get the
' same server so they can reach the database.
Imports System.Data.SqlClient
Imports Obtaza.Data.Core

Public Class PersistentSysCompanyCollection(Of T)
    Inherits BaseDataObjectCollection(Of T)

#Region " Public instance methods "

    Public Sub New(ByVal serverConnection As ServerConnection)
        MyBase.New(serverConnection)
        _tableName = "[SysCompany]"
    End Sub

    Public Function Load() As Boolean
        Dim reader As SqlDataReader
        ' An empty order clause uses the stored procedure; otherwise the clause is appended to a
        ' text query, e.g. "Select * From [SysCompany] Order By Name".
        If _defaultOrderBy = String.Empty Then
            reader = _server.ExecuteProcAndReturnReader("syscompany_SelectAll")
        Else
            Dim command As SqlCommand = CType(PrepareTextCommand(String.Format("Select * From {0} {1}", _tableName, _defaultOrderBy)), SqlCommand)
            reader = command.ExecuteReader()
        End If
        ' Unlike the keyed Load, a false result here is returned without the no-data exception
        ' check.
        Return (ProcessReader(reader))
    End Function

    Private Function ProcessDataReader(ByVal reader As SqlDataReader) As Boolean
        If ProcessReader(reader) = False Then
            ' With this flag set, a False result from ProcessReader throws instead of returning
            ' False.
            If _throwNoDataException = True Then
                Throw New AvLoadFailedException(_tableName)
            Else
                Return False
            End If
        End If
        Return True
    End Function

    Public Function Load(ByVal sysCompanyID As Int32) As Boolean
        Dim command As SqlCommand = CType(PrepareSpCommand("syscompany_SelectByDbKey"), SqlCommand)
        command.Parameters.Add("SysCompanyID", SqlDbType.Int)
        command.Parameters("SysCompanyID").Value = sysCompanyID
        Return (ProcessDataReader(command.ExecuteReader))
    End Function

    Public Sub Delete(ByVal sysCompanyID As Int32)
        Dim Command As SqlCommand = CType(PrepareSpCommand("syscompany_DeleteByDbKey"), SqlCommand)
        Command.Parameters.Add("SysCompanyID", SqlDbType.Int)
        Command.Parameters("SysCompanyID").Value = sysCompanyID
        Dim intResult As Int32 = Command.ExecuteNonQuery()
    End Sub

#End Region

#Region " Protected interface "

    Protected Overrides Function AddNewCore() As Object
        ' The cast requires T to implement IPersistentObject; otherwise it throws.
        Dim obj As IPersistentObject = CType(MyBase.AddNewCore(), IPersistentObject)
        obj.DBServer = _server
        Return obj
    End Function
#End Region

End Class
