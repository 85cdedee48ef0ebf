' Collection of system users on the application data server; new items are marked Added, and
' Exists answers whether a username is already stored.
Option Explicit On 
Imports Obtaza.Data.Core
Imports System.Data.Sqlclient

Public Class SysUsers
    Inherits PersistentSysUserCollection(Of SysUser)


#Region " Constructors "


    Public Sub New()
        MyBase.New(Application.DataServer)
    End Sub

#End Region

#Region " Overrides "
    Protected Overrides Function AddNewCore() As Object
        Dim newObject As SysUser = CType(MyBase.AddNewCore(), SysUser)
        newObject.RowState = DataRowState.Added
        Return newObject
    End Function
#End Region


#Region " Methods "

    ''' <summary>
    ''' Checks if the supplied username already exists
    ''' </summary>
    ''' <param name="userName">Username to look-up</param>
    ''' <returns>True if it exist otherwise false</returns>
    Public Function Exists(ByVal userName As String) As Boolean
        ' Counts rows in the collection's table whose UserName matches, passing the name as a
        ' parameter; Nothing is sent as an empty string, and any count above zero means the name
        ' is taken.
        Dim sql As String = String.Format("SELECT Count(*) FROM {0} WHERE UserName=@UserName" _
                                                      , _tableName)
        Dim cmd As SqlCommand = CType(PrepareTextCommand(sql), SqlCommand)
        cmd.Parameters.AddWithValue("@UserName", If(userName, String.Empty))
        Dim count As Object = cmd.ExecuteScalar

        If count > 0 Then
            Return True
        Else
            Return False
        End If

    End Function


#End Region

End Class
