Option Strict On
Option Explicit On 
Imports System.Security.Principal
''' <summary>
''' Identity of the logged-in user built from a SysLogin; roles are read only when first asked
''' for.
''' </summary>
Public Class UserIdentity
    Inherits GenericIdentity

    Private _isAuthenticated As Boolean = False
    Private _loginDetails As SysLogin
    Private _roles As UserRoles = Nothing
    Private _userName As String

    Public Sub New(ByVal loginInfo As SysLogin, ByVal authenticated As Boolean)
        MyBase.New(loginInfo.LoginName)

        _isAuthenticated = authenticated
        _loginDetails = loginInfo
        'normally _userName will equal loginInfo.LoginName but when we have a builtin login,
        'we will set _Username equal to our current sysuser as previously docked in the framework
        _userName = loginInfo.LoginName

        ' Non-builtin logins take their name from the linked SysUser, which must exist because
        ' Item(0) is read unchecked; builtin logins keep the login name.
        If (loginInfo.BuiltIn = False) Then
            'non builtin users are logged in using their usernames
            Dim userInfo As New SysUsers
            userInfo.Load(CInt(_loginDetails.SysUserID))
            _userName = userInfo.Item(0).Username
        End If


    End Sub
    Overrides ReadOnly Property IsAuthenticated() As Boolean
        Get
            Return _isAuthenticated
        End Get
    End Property
    ReadOnly Property UserName() As String
        Get
            Return _userName
        End Get
    End Property
    ReadOnly Property LoginId() As Integer
        Get
            Return CInt(_loginDetails.SysUserID)
        End Get
    End Property
    ReadOnly Property LoginDetails() As SysLogin
        Get
            Return _loginDetails
        End Get
    End Property
    ReadOnly Property Roles() As UserRoles
        Get

            ' Roles are read once and cached for the life of this identity.
            If _roles Is Nothing Then

                Dim rolesTemp As New UserRoles
                rolesTemp.Load(CInt(_loginDetails.SysUserID))

                _roles = rolesTemp

            End If

            Return _roles
        End Get
    End Property
End Class
