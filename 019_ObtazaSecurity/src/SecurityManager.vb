Imports System.Data.SqlClient
Imports Obtaza.Data.Core

''' <summary>
''' Who works in the program and who is logged in.
''' </summary>
Public Class SecurityManager

#Region " Properties "

    ''' <summary>
    ''' The name of the user working in the program, written into the AddedBy and ModifiedBy
    ''' columns: the name the program logged in with (the current principal), else the account
    ''' name of the operating system.
    ''' </summary>
    Public Shared ReadOnly Property LoginName() As String
        Get
            If Not String.IsNullOrEmpty(My.User.Name) Then Return My.User.Name
            Return Environment.UserName
        End Get
    End Property

#End Region

#Region " Functions "

    ''' <summary>
    ''' The logins that are logged in now, by login name.
    ''' </summary>
    Public Function GetLoggedInUsers() As SysLogins
        Dim returnValue As New SysLogins
        Dim cmd As New SqlCommand("syslogin_SelectLoggedIn", Application.DataServer.ActiveConnection, Application.DataServer.ActiveTransaction)
        cmd.CommandType = CommandType.StoredProcedure
        CType(returnValue, BaseDataObjectCollection(Of SysLogin)).Load(cmd)
        Return returnValue
    End Function

#End Region

End Class
