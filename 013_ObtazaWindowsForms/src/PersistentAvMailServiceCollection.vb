' Loads and deletes rows of the AvMailService table as a typed collection built on
' BaseDataObjectCollection. Load with no argument reads every row, and Load with a key reads one
' row through ProcessDataReader. Items created through AddNewCore are given the collection's
' server before they are returned, so they can reach the database themselves.
Imports Obtaza.Data.Core
Imports System.Data.SqlClient
Imports Obtaza.CodeBase

Public Class PersistentAvMailServiceCollection(Of T)
    Inherits BaseDataObjectCollection(Of T)

    Public Sub New(ByVal serverConnection As ServerConnection)
        MyBase.New(serverConnection)
        _tableName = "[AvMailService]"
    End Sub
    Public Function Load() As Boolean
        'Retrieve data reader
        Dim reader As SqlDataReader
        ' _defaultOrderBy is appended verbatim after the table name, so it must hold a whole
        ' clause; when it is empty the stored procedure is used instead.
        If _defaultOrderBy = String.Empty Then
            reader = _server.ExecuteProcAndReturnReader("avmailservice_SelectAll")
        Else
            Dim cmd As SqlCommand
            cmd = PrepareTextCommand("Select * From " & _tableName & " " & _defaultOrderBy)
            reader = cmd.ExecuteReader()
        End If
        Return ProcessReader(reader)
    End Function
    ''' <summary>
    ''' Turns a False result from ProcessReader into an AvLoadFailedException naming the table when
    ''' _throwNoDataException is set; otherwise the caller just gets False.
    ''' </summary>
    Private Function ProcessDataReader(ByVal reader As SqlDataReader) As Boolean
        Dim retVal As Boolean
        retVal = ProcessReader(reader)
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
   Public Function Load(ByVal mailServiceID As Integer) As Boolean
        'Retrieve data reader
        Dim cmd As SqlCommand
        cmd = PrepareSpCommand("avmailservice_SelectByDbKey")
        cmd.Parameters.Add("MailServiceID", SqlDbType.Int)
        cmd.Parameters("MailServiceID").Value = mailServiceID
        Dim reader As SqlDataReader
        reader = cmd.ExecuteReader()
        Return ProcessDataReader(reader)
    End Function
    Public Sub Delete(ByVal mailServiceID As Integer)
        Dim cmd As SqlCommand
        cmd = PrepareSpCommand("avmailservice_DeleteByDbKey")

        cmd.Parameters.Add("MailServiceID", SqlDbType.Int)
        cmd.Parameters("MailServiceID").Value = mailServiceID
        Dim recCnt As Integer
        recCnt = cmd.ExecuteNonQuery()
    End Sub

    Protected Overrides Function AddNewCore() As Object
        Dim item As IPersistentObject
        item = CType(MyBase.AddNewCore, IPersistentObject)
        item.DBServer = Me._server
        Return item
    End Function

End Class
