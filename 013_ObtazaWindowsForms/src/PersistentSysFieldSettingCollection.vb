' Loads and deletes SysFieldSetting rows as a typed collection built on BaseDataObjectCollection,
' taking its table name from PersistentSysFieldSetting. Load with no argument reads all rows
' through a stored procedure, or through a text SELECT when a default ordering clause is set. Load
' with a 64-bit key reads one row through ProcessDataReader. Items created through AddNewCore are
' given the collection's server before they are returned.
Imports Obtaza.Data.Core
Imports System.Data.SqlClient
Imports Obtaza.CodeBase

Public Class PersistentSysFieldSettingCollection(Of T)
    Inherits BaseDataObjectCollection(Of T)

    Public Sub New(ByVal serverConnection As ServerConnection)
        MyBase.New(serverConnection)
        _tableName = PersistentSysFieldSetting.TABLE_NAME
    End Sub

    Public Function Load() As Boolean
        'Retrieve data reader
        Dim reader As SqlDataReader
        ' _defaultOrderBy is appended verbatim after the table name, so it must hold a whole
        ' clause. This Load returns ProcessReader's result directly and does not apply the
        ' _throwNoDataException check.
        If _defaultOrderBy = String.Empty Then
            reader = _server.ExecuteProcAndReturnReader("sysfieldsetting_SelectAll")
        Else
            Dim cmd As SqlCommand
            cmd = PrepareTextCommand("Select * From " & _tableName & " " & _defaultOrderBy)
            reader = cmd.ExecuteReader()
        End If
        Return ProcessReader(reader)
    End Function

    Private Function ProcessDataReader(ByVal reader As SqlDataReader) As Boolean
        Dim retVal As Boolean
        retVal = ProcessReader(reader)
        ' A False result from ProcessReader becomes an AvLoadFailedException naming the table when
        ' _throwNoDataException is set; otherwise the caller just gets False.
        If retVal = False Then
            If _throwNoDataException Then
                Throw New AvLoadFailedException(_tableName)
            Else
                Return False
            End If
        Else
            Return True
        End If
    End Function
	 Public Function Load(ByVal sysFieldSettingID As System.Int64) As Boolean
        'Retrieve data reader
        Dim cmd As SqlCommand
        cmd = PrepareSpCommand("sysfieldsetting_SelectByDbKey")

        cmd.Parameters.Add("SysFieldSettingID", SqlDbType.BigInt)
        cmd.Parameters("SysFieldSettingID").Value = sysFieldSettingID
        Dim reader As SqlDataReader
        reader = cmd.ExecuteReader()
        Return ProcessDataReader(reader)
    End Function

    Public Sub Delete(ByVal sysFieldSettingID As System.Int64)
        Dim cmd As SqlCommand
        cmd = PrepareSpCommand("sysfieldsetting_DeleteByDbKey")

        cmd.Parameters.Add("SysFieldSettingID", SqlDbType.BigInt)
        cmd.Parameters("SysFieldSettingID").Value = sysFieldSettingID
        Dim recCnt As Integer = cmd.ExecuteNonQuery()
    End Sub

    Protected Overrides Function AddNewCore() As Object
        Dim item As IPersistentObject
        item = CType(MyBase.AddNewCore, IPersistentObject)
        item.DBServer = Me._server
        Return item
    End Function

End Class
