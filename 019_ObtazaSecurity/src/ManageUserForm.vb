' Provides a Windows Forms dialog that adds, edits or shows one system user, covering personal
' details, login account settings and role membership. The InitializeForm overloads load the user
' and choose the form mode, and the mode hooks bind text boxes and check boxes to the shared
' _oUser and _oLogin objects. UserBindingSource_CurrentChanged copies gender, account expiry and
' enabled state into controls that have no binding, and saving copies those values back before
' updating the user and then, if it changed, the login. The role and account-status buttons write
' to storage straight away rather than waiting for Save, then clear IsDirty.
Imports System.ComponentModel
Imports Obtaza.CodeBase
Imports Obtaza.Windows.Forms
Imports Obtaza.Security.Views

Public Class ManageUserForm
    Inherits BaseForm

    ''' <summary>
    ''' Item(0) of this collection is the user being managed, whether it was loaded by id or created
    ''' by AddNew.
    ''' </summary>
    Private _oUsers As New SysUsers
    Private _oUser As SysUser
    ''' <summary>
    ''' Starts as a new blank login; in Edit mode SetAccountTabBinding replaces it with the user's
    ''' own LoginDetails.
    ''' </summary>
    Private _oLogin As New SysLogin
    Private _currenyManager As CurrencyManager


    ''' <summary>
    ''' Loads the user before the mode is set, so the mode hooks can read _oUsers.Item(0); a user id
    ''' that loads no rows fails at Item(0).
    ''' </summary>
    Public Overloads Sub InitializeForm(ByVal userId As Integer)

        MyBase.InitializeForm(True)

        _oUsers.Load(userId)
        Dim oUser As SysUser = _oUsers.Item(0)

        Me.FormMode = FormDisplayMode.Edit

        ' A built-in login opens read-only, and the account tab and role buttons are also disabled
        ' for it.
        If oUser.LoginDetails.BuiltIn Then
            Me.FormMode = FormDisplayMode.ViewOnly
        End If

    End Sub

    Public Overloads Sub InitializeForm()

        MyBase.InitializeForm(True)
        Me.FormMode = FormDisplayMode.Add

    End Sub

    ''' <summary>
    ''' Each binding is cleared before it is added because this runs again whenever the view mode is
    ''' set up, and a second binding of the same control property would throw.
    ''' </summary>
    Private Sub SetGeneralTabBinding()

        ' The managers list is filled before its SelectedValue binding, so the bound ManagerId can
        ' match an item.
        cboManagers.Databind()

        txtUserName.DataBindings.Clear()
        txtUserName.DataBindings.Add("Text", _oUser, "UserName")

        txtDisplayName.DataBindings.Clear()
        txtDisplayName.DataBindings.Add("Text", _oUser, "DisplayName")

        txtEmailAddress.DataBindings.Clear()
        txtEmailAddress.DataBindings.Add("Text", _oUser, "EmailAddress")

        txtFaxNo.DataBindings.Clear()
        txtFaxNo.DataBindings.Add("Text", _oUser, "FaxNo")

        txtFirstName.DataBindings.Clear()
        txtFirstName.DataBindings.Add("Text", _oUser, "FirstName")

        txtJobTitle.DataBindings.Clear()
        txtJobTitle.DataBindings.Add("Text", _oUser, "JobTitle")

        txtLastName.DataBindings.Clear()
        txtLastName.DataBindings.Add("Text", _oUser, "LastName")

        txtMiddleName.DataBindings.Clear()
        txtMiddleName.DataBindings.Add("Text", _oUser, "MiddleName")

        txtMobileNo.DataBindings.Clear()
        txtMobileNo.DataBindings.Add("Text", _oUser, "MobileNo")

        txtNotes.DataBindings.Clear()
        txtNotes.DataBindings.Add("Text", _oUser, "Notes")

        txtPhoneNo.DataBindings.Clear()
        txtPhoneNo.DataBindings.Add("Text", _oUser, "PhoneNo")

        txtWebsite.DataBindings.Clear()
        txtWebsite.DataBindings.Add("Text", _oUser, "WebUrl")

        txtDepartment.DataBindings.Clear()
        txtDepartment.DataBindings.Add("Text", _oUser, "Department")

        cboManagers.DataBindings.Clear()
        cboManagers.DataBindings.Add("SelectedValue", _oUser, "ManagerId")

    End Sub

    ''' <summary>
    ''' Account controls are bound only in Edit mode; in Add and read-only modes _oLogin keeps its
    ''' earlier value and these controls stay unbound.
    ''' </summary>
    Private Sub SetAccountTabBinding()

        If FormMode = FormDisplayMode.Edit Then

            _oLogin = _oUser.LoginDetails

            txtLoginName.DataBindings.Clear()
            txtLoginName.DataBindings.Add("Text", _oLogin, "LoginName")

            txtPinNumber.DataBindings.Clear()
            txtPinNumber.DataBindings.Add("Text", _oLogin, "PinNo")

            chkPasswordNeverExpires.DataBindings.Clear()
            chkPasswordNeverExpires.DataBindings.Add("Checked", _oLogin, "PasswordNeverExpires")

            chkForcePasswordAtNextLogin.DataBindings.Clear()
            chkForcePasswordAtNextLogin.DataBindings.Add("Checked", _oLogin, "ChangePasswordOnNextLogon")

            chkUserCannotChangePassword.DataBindings.Clear()
            ' The box says the opposite of AllowPasswordChange, so the value is turned over both ways.
            Dim cannotChangeBinding As Binding = chkUserCannotChangePassword.DataBindings.Add("Checked", _oLogin, "AllowPasswordChange")
            ' For example, AllowPasswordChange = True shows the box unchecked, and ticking the box
            ' stores False.
            AddHandler cannotChangeBinding.Format, Sub(s, ev) ev.Value = Not CBool(ev.Value)
            AddHandler cannotChangeBinding.Parse, Sub(s, ev) ev.Value = Not CBool(ev.Value)

            If _oLogin.BuiltIn Then
                AccountExpiryBox.Enabled = False
                AccountOptionBox.Enabled = False
                btnChangePassword.Enabled = False
                btnEnableDisable.Enabled = False
                GeneralBox.Enabled = False
            End If

        End If

    End Sub

    ''' <summary>
    ''' Add mode creates the user in the collection and binds only the general tab, since no login
    ''' or roles exist yet.
    ''' </summary>
    Protected Overrides Sub OnInitializeFormAddMode()

        MyBase.OnInitializeFormAddMode()

        _oUser = _oUsers.AddNew

        SetGeneralTabBinding()

        UserBindingSource.DataSource = _oUser

        Dim I As Integer = TabControl1.TabPages.Count - 1
        Do
            TabControl1.TabPages.RemoveAt(I)
            I -= 1
        Loop While I > 0

        UserBindingSource.ResumeBinding()
        txtUserName.Focus()

    End Sub

    ''' <summary>
    ''' Edit binds the user as the view modes do.
    ''' </summary>
    Protected Overrides Sub OnInitializeFormEditMode()
        MyBase.OnInitializeFormEditMode()
        ' Edit reuses the view-mode setup; that hook ignores the previous and current states
        ' passed here.
        OnInitializeFormViewMode(FormDisplayMode.View, FormDisplayMode.Edit)
    End Sub

    Protected Overrides Sub OnInitializeFormViewMode(ByVal previousState As FormDisplayMode, ByVal currentState As FormDisplayMode)

        _oUser = _oUsers.Item(0)

        SetGeneralTabBinding()
        SetAccountTabBinding()
        InitTabRoles()

        txtUserName.Enabled = False
        ' The handler is attached before DataSource is set, so the change of current item fills
        ' the unbound gender, expiry and enable/disable controls.
        AddHandler UserBindingSource.CurrentChanged, AddressOf UserBindingSource_CurrentChanged

        UserBindingSource.DataSource = _oUser

        Me.Text = "Manage User - " & _oUser.Username

    End Sub

    ''' <summary>
    ''' Rebuilds the roles list from the user's stored roles; the cursor is restored in Finally even
    ''' when loading fails.
    ''' </summary>
    Private Sub InitTabRoles()

        'set hour-glass cursor
        Me.Cursor = Cursors.WaitCursor

        Dim aListItem As ListViewItem
        Dim oSubItem As ListViewItem.ListViewSubItem

        Dim role As UserRoleView

        Try

            RolesListView.Items.Clear()

            Dim roles As UserRoleViews = _oUser.Roles()

            For Each role In roles

                aListItem = RolesListView.Items.Add(role.RoleName)

                ' The sub-item named "Id" holds the role id that btnRemoveRole_Click reads back.
                oSubItem = aListItem.SubItems.Add(CStr(role.SysRoleID))
                oSubItem.Name = "Id"

            Next

            If _oUser.LoginDetails.BuiltIn Then
                btnAddRole.Enabled = False
                btnRemoveRole.Enabled = False
            End If

        Catch ex As Exception
            HandleError(ex)
        Finally
            ' restore mouse cursor
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' The user comes from the binding source, but the login is read from _oUser; both refer to the
    ''' same user once view mode has run.
    ''' </summary>
    Private Sub UserBindingSource_CurrentChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim oUser As SysUser = UserBindingSource.DataSource

        If oUser.Gender = CodeBase.Gender.Male Then
            optMale.Checked = True
        Else
            optFemale.Checked = True
        End If

        Dim oLogin As SysLogin = _oUser.LoginDetails

        ' MyDateTime.MinValue marks an account that never expires, and OnSaveButton_Clicked writes
        ' the same value back for that choice.
        If oLogin.AccountExpiryDate = MyDateTime.MinValue Then
            optAccountNeverExpires.Checked = True
            AccountExpiryDatePicker.Enabled = False
        Else
            optAccountExpiresOn.Checked = True
            AccountExpiryDatePicker.Value = oLogin.AccountExpiryDate
            AccountExpiryDatePicker.Enabled = True
        End If

        ' Both handlers are removed before one is added, so the button never holds two Click
        ' handlers even though this runs again after each enable or disable.
        RemoveHandler btnEnableDisable.Click, AddressOf EnableAccount
        RemoveHandler btnEnableDisable.Click, AddressOf DisableAccount

        If oLogin.Disabled Then
            btnEnableDisable.Text = "Enable account"
            AddHandler btnEnableDisable.Click, AddressOf EnableAccount
        Else
            btnEnableDisable.Text = "Disable account"
            AddHandler btnEnableDisable.Click, AddressOf DisableAccount
        End If

    End Sub

    Protected Overrides Sub OnSaveButton_Clicked(ByVal sender As Object, ByVal e As System.EventArgs)

        Me.Cursor = Cursors.WaitCursor

        Try

            If Not ValidateForm() Then Return

            ' In Add mode CurrentChanged is never wired, so neither option may be selected yet.
            If Not optMale.Checked And Not optFemale.Checked Then
                MyMessageBox.ErrorBox("Please select either Male or Female")
                Return
            End If

            If optMale.Checked Then
                _oUser.Gender = CodeBase.Gender.Male
            Else
                _oUser.Gender = CodeBase.Gender.Female
            End If

            ' The user row is written before the login, so a failure here skips the login update
            ' and the base save.
            _oUser.ModifiedBy = SecurityManager.LoginName
            If FormMode = FormDisplayMode.Add Then
                _oUser.DateCreated = DateTime.Now
            End If
            _oUser.Update()

            ' Expiry is copied back only outside Add mode; in Add mode _oLogin is the blank field
            ' value and is written only if it is dirty.
            If FormMode <> FormDisplayMode.Add Then
                _oLogin.AccountExpiryDate = If(optAccountNeverExpires.Checked, MyDateTime.MinValue, AccountExpiryDatePicker.Value.Date)
            End If

            If _oLogin.IsDirty Then
                _oLogin.Update()
            End If

            If FormMode = FormDisplayMode.Add Then
                MyMessageBox.Show(My.Resources.NewUserSetupMessage)
            End If

            ' The base save runs only after every update above succeeds; any exception goes to
            ' HandleError instead.
            MyBase.OnSaveButton_Clicked(sender, e)

        Catch ex As Exception
            HandleError(ex)
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Only the listed control names are kept as validation errors; errors on every other control
    ''' are ignored.
    ''' </summary>
    Protected Overrides Sub ProcessInvalidControl(ByVal sender As Object, ByVal e As InvalidControlEventArgs)

        Select Case e.Name.Trim

            Case "txtUserName", _
                 "txtNewLoginName", _
                 "txtFirstName", _
                 "txtLastName", _
                 "txtDisplayName", _
                 "txtShortName"

                e.Ignore = False

            Case Else

                e.Ignore = True

        End Select

    End Sub


    ''' <summary>
    ''' The password dialog stores the new password itself; the login is reloaded so the in-memory
    ''' _oLogin carries the new value when it is saved later.
    ''' </summary>
    Private Sub btnChangePassword_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnChangePassword.Click

        Dim changePasswordForm As New ChangePasswordForm
        changePasswordForm.InitializeForm(_oUser.SysUserId)

        If changePasswordForm.ShowDialog = DialogResult.OK Then

            Dim oLogins As New SysLogins
            oLogins.Load(_oUser.SysUserId)

            _oLogin.Password = oLogins.Item(0).Password
            MyMessageBox.Show("Password has been changed successfully")
            IsDirty = False

        End If

    End Sub

    ''' <summary>
    ''' Saves the enabled state at once, then reloads the login and reruns the CurrentChanged
    ''' handler to flip the button text and its Click handler.
    ''' </summary>
    Private Sub EnableAccount(ByVal sender As Object, ByVal e As System.EventArgs)

        _oLogin.ModifiedBy = SecurityManager.LoginName
        _oLogin.EnableAccount()
        _oLogin = _oUser.LoginDetails

        MyMessageBox.Show("Account is now enabled")
        UserBindingSource_CurrentChanged(UserBindingSource, e)

    End Sub

    Private Sub DisableAccount(ByVal sender As Object, ByVal e As System.EventArgs)

        Me.Cursor = Cursors.WaitCursor

        Try

            ' The dialog result is not checked; whatever Notes holds is stored on the login before
            ' it is disabled.
            Dim oForm As New NotesForm
            oForm.ShowDialog()

            _oLogin.Notes = oForm.Notes
            _oLogin.ModifiedBy = SecurityManager.LoginName
            _oLogin.DisableAccount()

            ' The login is reloaded from the user so later saves start from the stored disabled
            ' state.
            _oLogin = _oUser.LoginDetails

            MyMessageBox.Show("Account is now disabled")
            UserBindingSource_CurrentChanged(UserBindingSource, e)

            IsDirty = False

        Catch ex As Exception
            HandleError(ex)
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Lists every stored role; each selected role is saved straight away, so IsDirty is cleared
    ''' afterwards.
    ''' </summary>
    Private Sub btnAddRole_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAddRole.Click

        Me.Cursor = Cursors.WaitCursor

        Try

            Dim oForm As New ListSelectionForm

            oForm.Text = "Add Roles"

            Dim availableList As New ListItemCollection
            Dim oRoles As New SysRoles
            Dim oRole As SysRole

            oRoles.Load()

            For Each oRole In oRoles

                availableList.Add(New ListItem(oRole.RoleName, CStr(oRole.SysRoleId)))

            Next

            oForm.AvailableList = availableList
            oForm.AvailableListTitle = "Available Roles"
            oForm.SelectedListTitle = "Selected Roles"

            oForm.InitializeForm()
            oForm.ShowDialog()

            If Not oForm.DialogCancelled Then

                For Each aListItem As ListItem In oForm.SelectedList

                    Dim oRoleMember As UserRoles = New UserRoles
                    oRoleMember.Load(_oUser.SysUserId)

                    ' Any existing link to the same role is deleted before the new one is added,
                    ' so choosing a role the user already holds does not duplicate it.
                    oRoleMember.Delete(_oUser.SysUserId, CInt(aListItem.ItemKey))

                    Dim oUserRole As UserRole = oRoleMember.AddNew
                    oUserRole.SysRoleID = CInt(aListItem.ItemKey)
                    oUserRole.SysUserID = _oUser.SysUserId
                    oUserRole.DateAdded = System.DateTime.Now
                    oUserRole.LoginName = SecurityManager.LoginName
                    oUserRole.Update()

                Next

                InitTabRoles()

            End If

            IsDirty = False

        Catch ex As Exception
            HandleError(ex)
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    Private Sub btnRemoveRole_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRemoveRole.Click

        Me.Cursor = Cursors.WaitCursor

        Try

            If RolesListView.SelectedItems.Count > 0 Then

                ' Only the first selected row is removed, using the role id from its "Id"
                ' sub-item.
                Dim oSubItem As ListViewItem.ListViewSubItem = RolesListView.SelectedItems(0).SubItems("Id")
                Dim roleMembers As New UserRoles

                roleMembers.Load(_oUser.SysUserId)

                ' Cancelling returns before the delete; Finally still restores the cursor, and
                ' IsDirty is left unchanged.
                If Not MyMessageBox.IsConfirmed("Are you sure you wish to remove this role?") Then Return

                roleMembers.Delete(_oUser.SysUserId, CInt(oSubItem.Text))

                InitTabRoles()

            End If

            ' Role changes are already written to storage, so the form has nothing left to save
            ' for them.
            IsDirty = False

        Catch ex As Exception
            HandleError(ex)
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    Private Sub optAccountExpiresOn_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optAccountExpiresOn.CheckedChanged
        AccountExpiryDatePicker.Enabled = optAccountExpiresOn.Checked
    End Sub

    ''' <summary>
    ''' Fills an empty display name from the first and last names; for example "Ann" and "Lee" gives
    ''' "Ann Lee".
    ''' </summary>
    Private Sub txtLastName_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtLastName.Validating
        If _oUser.DisplayName = String.Empty Then
            _oUser.DisplayName = String.Format("{0} {1}", txtFirstName.Text, txtLastName.Text)
        End If
    End Sub

    ''' <summary>
    ''' An empty short name takes the display name as typed, so leaving the last name first can
    ''' chain both defaults.
    ''' </summary>
    Private Sub txtDisplayName_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtDisplayName.Validating
        If _oUser.ShortName = String.Empty Then
            _oUser.ShortName = txtDisplayName.Text
        End If
    End Sub

End Class
