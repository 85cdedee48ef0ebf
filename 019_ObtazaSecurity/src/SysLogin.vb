Imports Obtaza.CodeBase.Attributes

''' <summary>
''' A user's login: its password, whether it may be used and whether it is logged in. Each
''' method writes the change at once through the login's own server connection.
''' </summary>
Public Class SysLogin
    Inherits PersistentSysLogin

#Region " Constructors "

    ''' <summary>
    ''' A login made with New stands for no row: only SysLogins.AddNew marks one to insert.
    ''' </summary>
    Public Sub New()
        RowState = DataRowState.Unchanged
    End Sub

#End Region

#Region " Properties "

    ''' <summary>
    ''' The password as it was typed; Password holds it encrypted.
    ''' </summary>
    <HiddenColumn()> _
    Public ReadOnly Property PasswordRaw() As String
        Get
            If String.IsNullOrEmpty(Password) Then Return String.Empty
            Return New DataProtectionService().Decrypt(Password)
        End Get
    End Property

#End Region

#Region " Methods "

    ''' <summary>
    ''' Stores the new password encrypted; the user need not change it again at the next logon.
    ''' </summary>
    Public Sub ChangePassword(ByVal newPassword As String)
        Password = New DataProtectionService().Encrypt(newPassword)
        DatePasswordChanged = DateTime.Now
        ChangePasswordOnNextLogon = False
        DateLastModified = DateTime.Now
        Update()
    End Sub

    ''' <summary>
    ''' Ends the login's session. False when it was not logged in.
    ''' </summary>
    Public Function LogOutUser() As Boolean
        If Not LoggedIn Then Return False
        LoggedIn = False
        DateLoggedOut = DateTime.Now
        DateLastModified = DateTime.Now
        Update()
        Return True
    End Function

    ''' <summary>
    ''' Lets the user log in again.
    ''' </summary>
    Public Sub EnableAccount()
        Disabled = False
        DateLastModified = DateTime.Now
        Update()
    End Sub

    ''' <summary>
    ''' Stops the user from logging in; the caller sets Notes to the reason first.
    ''' </summary>
    Public Sub DisableAccount()
        Disabled = True
        DateLastModified = DateTime.Now
        Update()
    End Sub

#End Region

End Class
