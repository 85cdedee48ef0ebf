' Business object for a system user that reads its roles, menu groups and menu items, and saves
' itself together with a login record. Update runs the duplicate-username check, the base save
' and, for new users, the insert of a disabled default login in one transaction, so a failed login
' insert also undoes the user save. Reads of related data skip or refuse users still in Added
' state, since they have no stored id yet.
Imports Obtaza.Data.Core
Imports Obtaza.Security.Views
Imports Obtaza.CodeBase.Attributes

Public Class SysUser
    Inherits PersistentSysUser

#Region " Functions "

    Function Roles() As UserRoleViews
        Dim returnValue As New UserRoleViews
        ' A user still in Added state has no stored rows, so an empty collection is returned
        ' instead of querying.
        If RowState <> DataRowState.Added Then
            returnValue.Load(sysUserId)
        End If
        Return returnValue
    End Function


    Public Function MenuGroups() As RoleMenuGroupViews
        Dim returnValue As New RoleMenuGroupViews

        Dim cmd As New SqlClient.SqlCommand()

        ' The command joins the data server's active connection and transaction, so the read sees
        ' changes made earlier in the same transaction.
        Application.DataServer.Open()

        cmd.CommandText = "sysuser_SelectMenuGroup"
        cmd.CommandType = CommandType.StoredProcedure

        cmd.Parameters.Add("UserId", SqlDbType.Int)
        cmd.Parameters("UserId").Value = sysUserId

        cmd.Connection = Application.DataServer.ActiveConnection
        cmd.Transaction = Application.DataServer.ActiveTransaction

        ' Cast to the base collection type to call its command-based Load, which runs the command
        ' and fills returnValue.
        CType(returnValue, BaseDataObjectCollection(Of RoleMenuGroupView)).Load(cmd)

        Return returnValue

    End Function


    Public Function MenuGroupItems(ByVal menuGroupNumber As Integer) As RoleMenuGroupItemViews
        Dim returnValue As New RoleMenuGroupItemViews

        Dim cmd As New SqlClient.SqlCommand()

        Application.DataServer.Open()

        cmd.CommandText = "sysuser_SelectMenuGroupItem"
        cmd.CommandType = CommandType.StoredProcedure

        cmd.Parameters.Add("UserId", SqlDbType.Int)
        cmd.Parameters("UserId").Value = sysUserId

        cmd.Parameters.Add("MenuGroupNo", SqlDbType.Int)
        cmd.Parameters("MenuGroupNo").Value = menuGroupNumber

        cmd.Connection = Application.DataServer.ActiveConnection
        cmd.Transaction = Application.DataServer.ActiveTransaction

        CType(returnValue, BaseDataObjectCollection(Of RoleMenuGroupItemView)).Load(cmd)

        Return returnValue

    End Function

#End Region

#Region " Sub Routines "


    'Override the parent Update so that we automatically create a login
    'for this user
    Public Overrides Sub Update()

        BeginTran()

        Try

            'Prevent a duplicate username
            If (_dataRowState = DataRowState.Added) Then
                Dim users As New SysUsers
                If users.Exists(Username) Then
                    Throw New AvDuplicateUserNameException(Username)
                End If
            End If

            ' Captured before MyBase.Update, whose save may change RowState; the login insert
            ' below depends on the state the user had on entry.
            Dim oldRowState As DataRowState = RowState

            MyBase.Update()

            Dim logins As New SysLogins

            'Insert default record if we are adding
            If oldRowState = DataRowState.Added Then

                ' The default login copies the user's id and name, starts with an empty password
                ' and PIN, and must have its password changed at the first logon.
                Dim loginObject As SysLogin = logins.AddNew

                loginObject.SysUserID = SysUserId
                loginObject.LoginName = Username
                loginObject.PinNo = String.Empty
                loginObject.Password = String.Empty
                'new logins are disabled by default
                loginObject.Disabled = True
                loginObject.AllowPasswordChange = True
                loginObject.ChangePasswordOnNextLogon = True
                loginObject.DateCreated = DateTime.Now
                loginObject.ModifiedBy = Username
                loginObject.Notes = My.Resources.NewLoginAutoDisabledMessage
                loginObject.Update()

            End If


            CommitTran()

        Catch ex As Exception
            RollBackTran()
            Throw ex

        End Try
    End Sub


#End Region

    ''Returns the related login object
    <HiddenColumn()> _
    Public ReadOnly Property LoginDetails() As SysLogin
        Get
            Dim logins As New SysLogins
            ' New users have no login row yet, so the property throws rather than loading;
            ' otherwise the first loaded login is returned.
            If RowState <> DataRowState.Added Then
                logins.Load(sysUserId)
                Return logins(0)
            Else
                Throw New InvalidOperationException("Property is not available when in object is in addmode")

            End If
        End Get
    End Property
#Region " Events "

    ''' <param name="sender">The instance that raised the event.</param>
    ''' <param name="loginObject">Default login object for the supplied user.</param>
    Public Event AssignLoginName(ByVal sender As Object, ByVal loginObject As SysLogin)
#End Region

End Class
