' Reads, deletes and creates SysLogin rows through a collection tied to one server connection.
' Load without a key reads every row, either through a stored procedure or, when a default
' ordering is set, through a text query. Load with a key reads one user's rows and can throw when
' nothing comes back. Each item the collection creates gets its server, so the item can save
' itself.
Imports System
Imports System.Data
Imports System.Data.SqlClient

Imports Obtaza.Data.Core
Imports Obtaza.CodeBase

Public Class PersistentSysLoginCollection(Of T As {New, IPersistentObject})
	Inherits BaseDataObjectCollection(Of T)

	Public Sub New(ByVal serverConnection As ServerConnection)
		MyBase.New(serverConnection)
		Me._tableName = "[SysLogin]"
	End Sub
	Public Function Load() As Boolean

		Dim dr As SqlDataReader

		' An order clause is appended after the table name, for example "Select * From [SysLogin]
		' Order By SysUserID", so the field must hold the whole clause, keyword included.
		If Me._defaultOrderBy = String.Empty Then
			dr = DirectCast(Me._server.ExecuteProcAndReturnReader("syslogin_SelectAll"), SqlDataReader)
		Else
			Dim comm As SqlCommand
			comm = DirectCast(PrepareTextCommand(String.Format("Select * From {0} {1}", Me._tableName, Me._defaultOrderBy)), SqlCommand)
			dr = comm.ExecuteReader
		End If

		Return Me.ProcessReader(dr)
	End Function
	''' <summary>
	''' When _throwNoDataException is set, an empty read becomes AvLoadFailedException; otherwise
	''' the False result passes through.
	''' </summary>
	Private Function ProcessDataReader(ByVal reader As SqlDataReader) As Boolean
		If Not Me.ProcessReader(reader) Then
			If Me._throwNoDataException Then
				Throw New AvLoadFailedException(Me._tableName)
			Else
				Return False
			End If
		Else
			Return True
		End If
	End Function
	Public Function Load(ByVal sysUserID As Long) As Boolean

		Dim cmd As SqlCommand = DirectCast(PrepareSpCommand("syslogin_SelectByDbKey"), SqlCommand)

		cmd.Parameters.Add("SysUserID", SqlDbType.BigInt)
		cmd.Parameters("SysUserID").Value = sysUserID

		Return Me.ProcessDataReader(cmd.ExecuteReader)

	End Function
	Public Sub Delete(ByVal sysUserID As Long)

		Dim cmd As SqlCommand = DirectCast(PrepareSpCommand("syslogin_DeleteByDbKey"), SqlCommand)

		cmd.Parameters.Add("SysUserID", SqlDbType.BigInt)
		cmd.Parameters("SysUserID").Value = sysUserID

		Dim recordsAffected As Integer = cmd.ExecuteNonQuery()

	End Sub

	Protected Overrides Function AddNewCore() As Object
		Dim datum As IPersistentObject = DirectCast(MyBase.AddNewCore(), IPersistentObject)
		datum.DBServer = Me._server
		Return datum
	End Function

End Class
