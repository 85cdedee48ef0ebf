Imports Obtaza.Windows.Forms

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ManageUserForm
    Inherits Obtaza.Windows.Forms.BaseForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.UserBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.Panel1 = New Obtaza.Windows.Forms.ButtonPanel()
        Me.tabMemberRoles = New System.Windows.Forms.TabPage()
        Me.btnRemoveRole = New System.Windows.Forms.Button()
        Me.btnAddRole = New System.Windows.Forms.Button()
        Me.RolesListView = New System.Windows.Forms.ListView()
        Me.MemberOf_HeaderRoleName = CType(New System.Windows.Forms.ColumnHeader(),System.Windows.Forms.ColumnHeader)
        Me.tabAccount = New System.Windows.Forms.TabPage()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.txtLoginName = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.btnChangePassword = New System.Windows.Forms.Button()
        Me.btnEnableDisable = New System.Windows.Forms.Button()
        Me.AccountExpiryBox = New System.Windows.Forms.GroupBox()
        Me.AccountExpiryDatePicker = New System.Windows.Forms.DateTimePicker()
        Me.optAccountExpiresOn = New System.Windows.Forms.RadioButton()
        Me.optAccountNeverExpires = New System.Windows.Forms.RadioButton()
        Me.AccountOptionBox = New System.Windows.Forms.GroupBox()
        Me.chkUserCannotChangePassword = New System.Windows.Forms.CheckBox()
        Me.chkForcePasswordAtNextLogin = New System.Windows.Forms.CheckBox()
        Me.chkPasswordNeverExpires = New System.Windows.Forms.CheckBox()
        Me.tabGeneral = New System.Windows.Forms.TabPage()
        Me.GeneralBox = New System.Windows.Forms.GroupBox()
        Me.UserNameLabel = New System.Windows.Forms.Label()
        Me.VerticalLine3 = New Obtaza.Windows.Forms.VerticalLine()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.txtFirstName = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.VerticalLine2 = New Obtaza.Windows.Forms.VerticalLine()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtNotes = New System.Windows.Forms.TextBox()
        Me.optMale = New System.Windows.Forms.RadioButton()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtEmailAddress = New System.Windows.Forms.TextBox()
        Me.txtWebsite = New System.Windows.Forms.TextBox()
        Me.optFemale = New System.Windows.Forms.RadioButton()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtPhoneNo = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.txtDisplayName = New System.Windows.Forms.TextBox()
        Me.VerticalLine1 = New Obtaza.Windows.Forms.VerticalLine()
        Me.txtMiddleName = New System.Windows.Forms.TextBox()
        Me.txtUserName = New System.Windows.Forms.TextBox()
        Me.txtFaxNo = New System.Windows.Forms.TextBox()
        Me.txtJobTitle = New System.Windows.Forms.TextBox()
        Me.txtLastName = New System.Windows.Forms.TextBox()
        Me.txtMobileNo = New System.Windows.Forms.TextBox()
        Me.txtDepartment = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.txtPinNumber = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cboManagers = New Obtaza.Security.UserComboBox()
        Me.UserRolesBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        CType(Me.UserBindingSource,System.ComponentModel.ISupportInitialize).BeginInit
        Me.tabMemberRoles.SuspendLayout
        Me.tabAccount.SuspendLayout
        Me.GroupBox1.SuspendLayout
        Me.AccountExpiryBox.SuspendLayout
        Me.AccountOptionBox.SuspendLayout
        Me.tabGeneral.SuspendLayout
        Me.GeneralBox.SuspendLayout
        Me.TabControl1.SuspendLayout
        CType(Me.ErrorProvider1,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.UserRolesBindingSource,System.ComponentModel.ISupportInitialize).BeginInit
        Me.SuspendLayout
        '
        'UserBindingSource
        '
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.LayoutType = Obtaza.Windows.Forms.ButtonPanelLayoutType.Right
        Me.Panel1.Location = New System.Drawing.Point(0, 438)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(623, 41)
        Me.Panel1.TabIndex = 1
        '
        'tabMemberRoles
        '
        Me.tabMemberRoles.Controls.Add(Me.btnRemoveRole)
        Me.tabMemberRoles.Controls.Add(Me.btnAddRole)
        Me.tabMemberRoles.Controls.Add(Me.RolesListView)
        Me.tabMemberRoles.Location = New System.Drawing.Point(4, 22)
        Me.tabMemberRoles.Name = "tabMemberRoles"
        Me.tabMemberRoles.Padding = New System.Windows.Forms.Padding(3)
        Me.tabMemberRoles.Size = New System.Drawing.Size(615, 408)
        Me.tabMemberRoles.TabIndex = 4
        Me.tabMemberRoles.Text = "Roles"
        Me.tabMemberRoles.UseVisualStyleBackColor = true
        '
        'btnRemoveRole
        '
        Me.btnRemoveRole.Location = New System.Drawing.Point(152, 247)
        Me.btnRemoveRole.Name = "btnRemoveRole"
        Me.btnRemoveRole.Size = New System.Drawing.Size(138, 23)
        Me.btnRemoveRole.TabIndex = 9
        Me.btnRemoveRole.Text = "Remove Role(s)"
        Me.btnRemoveRole.UseVisualStyleBackColor = true
        '
        'btnAddRole
        '
        Me.btnAddRole.Location = New System.Drawing.Point(8, 247)
        Me.btnAddRole.Name = "btnAddRole"
        Me.btnAddRole.Size = New System.Drawing.Size(138, 23)
        Me.btnAddRole.TabIndex = 8
        Me.btnAddRole.Text = "Add Role(s)"
        Me.btnAddRole.UseVisualStyleBackColor = true
        '
        'RolesListView
        '
        Me.RolesListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.MemberOf_HeaderRoleName})
        Me.RolesListView.FullRowSelect = true
        Me.RolesListView.Location = New System.Drawing.Point(6, 6)
        Me.RolesListView.Name = "RolesListView"
        Me.RolesListView.Size = New System.Drawing.Size(601, 235)
        Me.RolesListView.TabIndex = 6
        Me.RolesListView.UseCompatibleStateImageBehavior = false
        Me.RolesListView.View = System.Windows.Forms.View.Details
        '
        'MemberOf_HeaderRoleName
        '
        Me.MemberOf_HeaderRoleName.Text = "Listed in Role(s)"
        Me.MemberOf_HeaderRoleName.Width = 570
        '
        'tabAccount
        '
        Me.tabAccount.Controls.Add(Me.GroupBox1)
        Me.tabAccount.Controls.Add(Me.btnChangePassword)
        Me.tabAccount.Controls.Add(Me.btnEnableDisable)
        Me.tabAccount.Controls.Add(Me.AccountExpiryBox)
        Me.tabAccount.Controls.Add(Me.AccountOptionBox)
        Me.tabAccount.Location = New System.Drawing.Point(4, 22)
        Me.tabAccount.Name = "tabAccount"
        Me.tabAccount.Padding = New System.Windows.Forms.Padding(3)
        Me.tabAccount.Size = New System.Drawing.Size(615, 408)
        Me.tabAccount.TabIndex = 2
        Me.tabAccount.Text = "Account"
        Me.tabAccount.UseVisualStyleBackColor = true
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtPinNumber)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.txtLoginName)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Location = New System.Drawing.Point(6, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(602, 39)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = false
        '
        'txtLoginName
        '
        Me.txtLoginName.Location = New System.Drawing.Point(76, 13)
        Me.txtLoginName.MaxLength = 30
        Me.txtLoginName.Name = "txtLoginName"
        Me.txtLoginName.Size = New System.Drawing.Size(128, 20)
        Me.txtLoginName.TabIndex = 0
        '
        'Label7
        '
        Me.Label7.AutoSize = true
        Me.Label7.Location = New System.Drawing.Point(6, 16)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(64, 13)
        Me.Label7.TabIndex = 0
        Me.Label7.Text = "LoginName:"
        '
        'btnChangePassword
        '
        Me.btnChangePassword.Location = New System.Drawing.Point(152, 247)
        Me.btnChangePassword.Name = "btnChangePassword"
        Me.btnChangePassword.Size = New System.Drawing.Size(138, 23)
        Me.btnChangePassword.TabIndex = 4
        Me.btnChangePassword.Text = "Change Password"
        Me.btnChangePassword.UseVisualStyleBackColor = true
        '
        'btnEnableDisable
        '
        Me.btnEnableDisable.Location = New System.Drawing.Point(8, 247)
        Me.btnEnableDisable.Name = "btnEnableDisable"
        Me.btnEnableDisable.Size = New System.Drawing.Size(138, 23)
        Me.btnEnableDisable.TabIndex = 3
        Me.btnEnableDisable.Text = "Disable Account"
        Me.btnEnableDisable.UseVisualStyleBackColor = true
        '
        'AccountExpiryBox
        '
        Me.AccountExpiryBox.Controls.Add(Me.AccountExpiryDatePicker)
        Me.AccountExpiryBox.Controls.Add(Me.optAccountExpiresOn)
        Me.AccountExpiryBox.Controls.Add(Me.optAccountNeverExpires)
        Me.AccountExpiryBox.Location = New System.Drawing.Point(6, 154)
        Me.AccountExpiryBox.Name = "AccountExpiryBox"
        Me.AccountExpiryBox.Size = New System.Drawing.Size(602, 77)
        Me.AccountExpiryBox.TabIndex = 2
        Me.AccountExpiryBox.TabStop = false
        Me.AccountExpiryBox.Text = "Account expires"
        '
        'AccountExpiryDatePicker
        '
        Me.AccountExpiryDatePicker.Location = New System.Drawing.Point(81, 44)
        Me.AccountExpiryDatePicker.Name = "AccountExpiryDatePicker"
        Me.AccountExpiryDatePicker.Size = New System.Drawing.Size(144, 20)
        Me.AccountExpiryDatePicker.TabIndex = 2
        '
        'optAccountExpiresOn
        '
        Me.optAccountExpiresOn.AutoSize = true
        Me.optAccountExpiresOn.Location = New System.Drawing.Point(13, 46)
        Me.optAccountExpiresOn.Name = "optAccountExpiresOn"
        Me.optAccountExpiresOn.Size = New System.Drawing.Size(62, 17)
        Me.optAccountExpiresOn.TabIndex = 1
        Me.optAccountExpiresOn.Text = "End of :"
        Me.optAccountExpiresOn.UseVisualStyleBackColor = true
        '
        'optAccountNeverExpires
        '
        Me.optAccountNeverExpires.AutoSize = true
        Me.optAccountNeverExpires.Checked = true
        Me.optAccountNeverExpires.Location = New System.Drawing.Point(13, 23)
        Me.optAccountNeverExpires.Name = "optAccountNeverExpires"
        Me.optAccountNeverExpires.Size = New System.Drawing.Size(54, 17)
        Me.optAccountNeverExpires.TabIndex = 0
        Me.optAccountNeverExpires.TabStop = true
        Me.optAccountNeverExpires.Text = "Never"
        Me.optAccountNeverExpires.UseVisualStyleBackColor = true
        '
        'AccountOptionBox
        '
        Me.AccountOptionBox.Controls.Add(Me.chkUserCannotChangePassword)
        Me.AccountOptionBox.Controls.Add(Me.chkForcePasswordAtNextLogin)
        Me.AccountOptionBox.Controls.Add(Me.chkPasswordNeverExpires)
        Me.AccountOptionBox.Location = New System.Drawing.Point(6, 41)
        Me.AccountOptionBox.Name = "AccountOptionBox"
        Me.AccountOptionBox.Size = New System.Drawing.Size(602, 100)
        Me.AccountOptionBox.TabIndex = 1
        Me.AccountOptionBox.TabStop = false
        Me.AccountOptionBox.Text = "Account options "
        '
        'chkUserCannotChangePassword
        '
        Me.chkUserCannotChangePassword.AutoSize = true
        Me.chkUserCannotChangePassword.Location = New System.Drawing.Point(13, 74)
        Me.chkUserCannotChangePassword.Name = "chkUserCannotChangePassword"
        Me.chkUserCannotChangePassword.Size = New System.Drawing.Size(171, 17)
        Me.chkUserCannotChangePassword.TabIndex = 2
        Me.chkUserCannotChangePassword.Text = "User cannot change password"
        Me.chkUserCannotChangePassword.UseVisualStyleBackColor = true
        '
        'chkForcePasswordAtNextLogin
        '
        Me.chkForcePasswordAtNextLogin.AutoSize = true
        Me.chkForcePasswordAtNextLogin.Location = New System.Drawing.Point(13, 51)
        Me.chkForcePasswordAtNextLogin.Name = "chkForcePasswordAtNextLogin"
        Me.chkForcePasswordAtNextLogin.Size = New System.Drawing.Size(220, 17)
        Me.chkForcePasswordAtNextLogin.TabIndex = 1
        Me.chkForcePasswordAtNextLogin.Text = "User must change password at next login"
        Me.chkForcePasswordAtNextLogin.UseVisualStyleBackColor = true
        '
        'chkPasswordNeverExpires
        '
        Me.chkPasswordNeverExpires.AutoSize = true
        Me.chkPasswordNeverExpires.Location = New System.Drawing.Point(13, 28)
        Me.chkPasswordNeverExpires.Name = "chkPasswordNeverExpires"
        Me.chkPasswordNeverExpires.Size = New System.Drawing.Size(138, 17)
        Me.chkPasswordNeverExpires.TabIndex = 0
        Me.chkPasswordNeverExpires.Text = "Password never expires"
        Me.chkPasswordNeverExpires.UseVisualStyleBackColor = true
        '
        'tabGeneral
        '
        Me.tabGeneral.Controls.Add(Me.GeneralBox)
        Me.tabGeneral.Location = New System.Drawing.Point(4, 22)
        Me.tabGeneral.Name = "tabGeneral"
        Me.tabGeneral.Padding = New System.Windows.Forms.Padding(3)
        Me.tabGeneral.Size = New System.Drawing.Size(615, 408)
        Me.tabGeneral.TabIndex = 0
        Me.tabGeneral.Text = "General "
        Me.tabGeneral.UseVisualStyleBackColor = true
        '
        'GeneralBox
        '
        Me.GeneralBox.Controls.Add(Me.UserNameLabel)
        Me.GeneralBox.Controls.Add(Me.VerticalLine3)
        Me.GeneralBox.Controls.Add(Me.Label13)
        Me.GeneralBox.Controls.Add(Me.txtFirstName)
        Me.GeneralBox.Controls.Add(Me.Label11)
        Me.GeneralBox.Controls.Add(Me.VerticalLine2)
        Me.GeneralBox.Controls.Add(Me.Label10)
        Me.GeneralBox.Controls.Add(Me.cboManagers)
        Me.GeneralBox.Controls.Add(Me.Label9)
        Me.GeneralBox.Controls.Add(Me.txtNotes)
        Me.GeneralBox.Controls.Add(Me.optMale)
        Me.GeneralBox.Controls.Add(Me.Label18)
        Me.GeneralBox.Controls.Add(Me.Label8)
        Me.GeneralBox.Controls.Add(Me.txtEmailAddress)
        Me.GeneralBox.Controls.Add(Me.txtWebsite)
        Me.GeneralBox.Controls.Add(Me.optFemale)
        Me.GeneralBox.Controls.Add(Me.Label2)
        Me.GeneralBox.Controls.Add(Me.txtPhoneNo)
        Me.GeneralBox.Controls.Add(Me.Label12)
        Me.GeneralBox.Controls.Add(Me.txtDisplayName)
        Me.GeneralBox.Controls.Add(Me.VerticalLine1)
        Me.GeneralBox.Controls.Add(Me.txtMiddleName)
        Me.GeneralBox.Controls.Add(Me.txtUserName)
        Me.GeneralBox.Controls.Add(Me.txtFaxNo)
        Me.GeneralBox.Controls.Add(Me.txtJobTitle)
        Me.GeneralBox.Controls.Add(Me.txtLastName)
        Me.GeneralBox.Controls.Add(Me.txtMobileNo)
        Me.GeneralBox.Controls.Add(Me.txtDepartment)
        Me.GeneralBox.Controls.Add(Me.Label3)
        Me.GeneralBox.Controls.Add(Me.Label17)
        Me.GeneralBox.Controls.Add(Me.Label5)
        Me.GeneralBox.Controls.Add(Me.Label14)
        Me.GeneralBox.Controls.Add(Me.Label15)
        Me.GeneralBox.Controls.Add(Me.Label4)
        Me.GeneralBox.Location = New System.Drawing.Point(6, 0)
        Me.GeneralBox.Name = "GeneralBox"
        Me.GeneralBox.Size = New System.Drawing.Size(602, 401)
        Me.GeneralBox.TabIndex = 0
        Me.GeneralBox.TabStop = false
        '
        'UserNameLabel
        '
        Me.UserNameLabel.AutoSize = true
        Me.UserNameLabel.Location = New System.Drawing.Point(7, 16)
        Me.UserNameLabel.Name = "UserNameLabel"
        Me.UserNameLabel.Size = New System.Drawing.Size(58, 13)
        Me.UserNameLabel.TabIndex = 0
        Me.UserNameLabel.Text = "Username:"
        '
        'VerticalLine3
        '
        Me.VerticalLine3.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.VerticalLine3.BackColor = System.Drawing.Color.Gray
        Me.VerticalLine3.Location = New System.Drawing.Point(7, 116)
        Me.VerticalLine3.Name = "VerticalLine3"
        Me.VerticalLine3.Size = New System.Drawing.Size(595, 1)
        Me.VerticalLine3.TabIndex = 43
        '
        'Label13
        '
        Me.Label13.AutoSize = true
        Me.Label13.Location = New System.Drawing.Point(7, 222)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(79, 13)
        Me.Label13.TabIndex = 12
        Me.Label13.Text = "Email Address :"
        '
        'txtFirstName
        '
        Me.txtFirstName.Location = New System.Drawing.Point(97, 39)
        Me.txtFirstName.Name = "txtFirstName"
        Me.txtFirstName.Size = New System.Drawing.Size(215, 20)
        Me.txtFirstName.TabIndex = 1
        '
        'Label11
        '
        Me.Label11.AutoSize = true
        Me.Label11.Location = New System.Drawing.Point(7, 274)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(61, 13)
        Me.Label11.TabIndex = 10
        Me.Label11.Text = "Mobile No :"
        '
        'VerticalLine2
        '
        Me.VerticalLine2.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.VerticalLine2.BackColor = System.Drawing.Color.Gray
        Me.VerticalLine2.Location = New System.Drawing.Point(6, 301)
        Me.VerticalLine2.Name = "VerticalLine2"
        Me.VerticalLine2.Size = New System.Drawing.Size(596, 1)
        Me.VerticalLine2.TabIndex = 39
        '
        'Label10
        '
        Me.Label10.AutoSize = true
        Me.Label10.Location = New System.Drawing.Point(345, 273)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(45, 13)
        Me.Label10.TabIndex = 9
        Me.Label10.Text = "Fax no :"
        '
        'Label9
        '
        Me.Label9.AutoSize = true
        Me.Label9.Location = New System.Drawing.Point(7, 248)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(58, 13)
        Me.Label9.TabIndex = 8
        Me.Label9.Text = "Phone No:"
        '
        'txtNotes
        '
        Me.txtNotes.Location = New System.Drawing.Point(96, 335)
        Me.txtNotes.Multiline = true
        Me.txtNotes.Name = "txtNotes"
        Me.txtNotes.Size = New System.Drawing.Size(498, 61)
        Me.txtNotes.TabIndex = 15
        '
        'optMale
        '
        Me.optMale.AutoSize = true
        Me.optMale.Location = New System.Drawing.Point(97, 91)
        Me.optMale.Name = "optMale"
        Me.optMale.Size = New System.Drawing.Size(48, 17)
        Me.optMale.TabIndex = 5
        Me.optMale.TabStop = true
        Me.optMale.Text = "Male"
        Me.optMale.UseVisualStyleBackColor = true
        '
        'Label18
        '
        Me.Label18.AutoSize = true
        Me.Label18.Location = New System.Drawing.Point(7, 338)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(41, 13)
        Me.Label18.TabIndex = 17
        Me.Label18.Text = "Notes :"
        '
        'Label8
        '
        Me.Label8.AutoSize = true
        Me.Label8.Location = New System.Drawing.Point(7, 93)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(31, 13)
        Me.Label8.TabIndex = 7
        Me.Label8.Text = "Sex :"
        '
        'txtEmailAddress
        '
        Me.txtEmailAddress.Location = New System.Drawing.Point(96, 219)
        Me.txtEmailAddress.Name = "txtEmailAddress"
        Me.txtEmailAddress.Size = New System.Drawing.Size(498, 20)
        Me.txtEmailAddress.TabIndex = 10
        '
        'txtWebsite
        '
        Me.txtWebsite.Location = New System.Drawing.Point(96, 309)
        Me.txtWebsite.Name = "txtWebsite"
        Me.txtWebsite.Size = New System.Drawing.Size(498, 20)
        Me.txtWebsite.TabIndex = 14
        '
        'optFemale
        '
        Me.optFemale.AutoSize = true
        Me.optFemale.Location = New System.Drawing.Point(151, 91)
        Me.optFemale.Name = "optFemale"
        Me.optFemale.Size = New System.Drawing.Size(59, 17)
        Me.optFemale.TabIndex = 6
        Me.optFemale.TabStop = true
        Me.optFemale.Text = "Female"
        Me.optFemale.UseVisualStyleBackColor = true
        '
        'Label2
        '
        Me.Label2.AutoSize = true
        Me.Label2.Location = New System.Drawing.Point(7, 42)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(61, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "First name :"
        '
        'txtPhoneNo
        '
        Me.txtPhoneNo.Location = New System.Drawing.Point(96, 245)
        Me.txtPhoneNo.Name = "txtPhoneNo"
        Me.txtPhoneNo.Size = New System.Drawing.Size(214, 20)
        Me.txtPhoneNo.TabIndex = 11
        '
        'Label12
        '
        Me.Label12.AutoSize = true
        Me.Label12.Location = New System.Drawing.Point(7, 312)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(52, 13)
        Me.Label12.TabIndex = 11
        Me.Label12.Text = "Website :"
        '
        'txtDisplayName
        '
        Me.txtDisplayName.Location = New System.Drawing.Point(404, 65)
        Me.txtDisplayName.Name = "txtDisplayName"
        Me.txtDisplayName.Size = New System.Drawing.Size(190, 20)
        Me.txtDisplayName.TabIndex = 4
        '
        'VerticalLine1
        '
        Me.VerticalLine1.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.VerticalLine1.BackColor = System.Drawing.Color.Gray
        Me.VerticalLine1.Location = New System.Drawing.Point(6, 208)
        Me.VerticalLine1.Name = "VerticalLine1"
        Me.VerticalLine1.Size = New System.Drawing.Size(596, 1)
        Me.VerticalLine1.TabIndex = 37
        '
        'txtMiddleName
        '
        Me.txtMiddleName.Location = New System.Drawing.Point(404, 39)
        Me.txtMiddleName.Name = "txtMiddleName"
        Me.txtMiddleName.Size = New System.Drawing.Size(190, 20)
        Me.txtMiddleName.TabIndex = 2
        '
        'txtUserName
        '
        Me.txtUserName.Location = New System.Drawing.Point(97, 13)
        Me.txtUserName.MaxLength = 30
        Me.txtUserName.Name = "txtUserName"
        Me.txtUserName.Size = New System.Drawing.Size(139, 20)
        Me.txtUserName.TabIndex = 0
        Me.txtUserName.Tag = "Username"
        '
        'txtFaxNo
        '
        Me.txtFaxNo.Location = New System.Drawing.Point(404, 270)
        Me.txtFaxNo.Name = "txtFaxNo"
        Me.txtFaxNo.Size = New System.Drawing.Size(190, 20)
        Me.txtFaxNo.TabIndex = 13
        '
        'txtJobTitle
        '
        Me.txtJobTitle.Location = New System.Drawing.Point(95, 179)
        Me.txtJobTitle.Name = "txtJobTitle"
        Me.txtJobTitle.Size = New System.Drawing.Size(217, 20)
        Me.txtJobTitle.TabIndex = 9
        '
        'txtLastName
        '
        Me.txtLastName.Location = New System.Drawing.Point(97, 65)
        Me.txtLastName.Name = "txtLastName"
        Me.txtLastName.Size = New System.Drawing.Size(215, 20)
        Me.txtLastName.TabIndex = 3
        '
        'txtMobileNo
        '
        Me.txtMobileNo.Location = New System.Drawing.Point(96, 271)
        Me.txtMobileNo.Name = "txtMobileNo"
        Me.txtMobileNo.Size = New System.Drawing.Size(214, 20)
        Me.txtMobileNo.TabIndex = 12
        '
        'txtDepartment
        '
        Me.txtDepartment.Location = New System.Drawing.Point(95, 127)
        Me.txtDepartment.Name = "txtDepartment"
        Me.txtDepartment.Size = New System.Drawing.Size(215, 20)
        Me.txtDepartment.TabIndex = 7
        '
        'Label3
        '
        Me.Label3.AutoSize = true
        Me.Label3.Location = New System.Drawing.Point(7, 65)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(62, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Last name :"
        '
        'Label17
        '
        Me.Label17.AutoSize = true
        Me.Label17.Location = New System.Drawing.Point(7, 156)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(84, 13)
        Me.Label17.TabIndex = 16
        Me.Label17.Text = "Manager name :"
        '
        'Label5
        '
        Me.Label5.AutoSize = true
        Me.Label5.Location = New System.Drawing.Point(322, 68)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(76, 13)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "Display name :"
        '
        'Label14
        '
        Me.Label14.AutoSize = true
        Me.Label14.Location = New System.Drawing.Point(7, 182)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(53, 13)
        Me.Label14.TabIndex = 13
        Me.Label14.Text = "Job Title :"
        '
        'Label15
        '
        Me.Label15.AutoSize = true
        Me.Label15.Location = New System.Drawing.Point(7, 129)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(68, 13)
        Me.Label15.TabIndex = 14
        Me.Label15.Text = "Department :"
        '
        'Label4
        '
        Me.Label4.AutoSize = true
        Me.Label4.Location = New System.Drawing.Point(322, 42)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(73, 13)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Middle name :"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.tabGeneral)
        Me.TabControl1.Controls.Add(Me.tabAccount)
        Me.TabControl1.Controls.Add(Me.tabMemberRoles)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Top
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(623, 434)
        Me.TabControl1.TabIndex = 0
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'txtPinNumber
        '
        Me.txtPinNumber.Location = New System.Drawing.Point(268, 13)
        Me.txtPinNumber.MaxLength = 15
        Me.txtPinNumber.Name = "txtPinNumber"
        Me.txtPinNumber.Size = New System.Drawing.Size(128, 20)
        Me.txtPinNumber.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = true
        Me.Label1.Location = New System.Drawing.Point(220, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(42, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Pin No:"
        '
        'cboManagers
        '
        Me.cboManagers.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboManagers.FormattingEnabled = true
        Me.cboManagers.Location = New System.Drawing.Point(95, 153)
        Me.cboManagers.Name = "cboManagers"
        Me.cboManagers.Size = New System.Drawing.Size(215, 21)
        Me.cboManagers.TabIndex = 8
        '
        'UserRolesBindingSource
        '
        Me.UserRolesBindingSource.DataSource = GetType(UserRoles)
        '
        'ManageUserForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 13!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(623, 479)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.TabControl1)
        Me.Name = "ManageUserForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Add new user"
        CType(Me.UserBindingSource,System.ComponentModel.ISupportInitialize).EndInit
        Me.tabMemberRoles.ResumeLayout(false)
        Me.tabAccount.ResumeLayout(false)
        Me.GroupBox1.ResumeLayout(false)
        Me.GroupBox1.PerformLayout
        Me.AccountExpiryBox.ResumeLayout(false)
        Me.AccountExpiryBox.PerformLayout
        Me.AccountOptionBox.ResumeLayout(false)
        Me.AccountOptionBox.PerformLayout
        Me.tabGeneral.ResumeLayout(false)
        Me.GeneralBox.ResumeLayout(false)
        Me.GeneralBox.PerformLayout
        Me.TabControl1.ResumeLayout(false)
        CType(Me.ErrorProvider1,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.UserRolesBindingSource,System.ComponentModel.ISupportInitialize).EndInit
        Me.ResumeLayout(false)

End Sub
    Friend WithEvents UserBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents Panel1 As Obtaza.Windows.Forms.ButtonPanel
    Friend WithEvents tabMemberRoles As System.Windows.Forms.TabPage
    Friend WithEvents btnRemoveRole As System.Windows.Forms.Button
    Friend WithEvents btnAddRole As System.Windows.Forms.Button
    Friend WithEvents RolesListView As System.Windows.Forms.ListView
    Friend WithEvents MemberOf_HeaderRoleName As System.Windows.Forms.ColumnHeader
    Friend WithEvents tabAccount As System.Windows.Forms.TabPage
    Friend WithEvents btnChangePassword As System.Windows.Forms.Button
    Friend WithEvents btnEnableDisable As System.Windows.Forms.Button
    Friend WithEvents AccountExpiryBox As System.Windows.Forms.GroupBox
    Friend WithEvents AccountExpiryDatePicker As System.Windows.Forms.DateTimePicker
    Friend WithEvents optAccountExpiresOn As System.Windows.Forms.RadioButton
    Friend WithEvents optAccountNeverExpires As System.Windows.Forms.RadioButton
    Friend WithEvents AccountOptionBox As System.Windows.Forms.GroupBox
    Friend WithEvents chkUserCannotChangePassword As System.Windows.Forms.CheckBox
    Friend WithEvents chkForcePasswordAtNextLogin As System.Windows.Forms.CheckBox
    Friend WithEvents chkPasswordNeverExpires As System.Windows.Forms.CheckBox
    Friend WithEvents txtLoginName As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents tabGeneral As System.Windows.Forms.TabPage
    Friend WithEvents GeneralBox As System.Windows.Forms.GroupBox
    Friend WithEvents UserNameLabel As System.Windows.Forms.Label
    Friend WithEvents VerticalLine3 As Obtaza.Windows.Forms.VerticalLine
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents txtFirstName As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents VerticalLine2 As Obtaza.Windows.Forms.VerticalLine
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents cboManagers As Obtaza.Security.UserComboBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtNotes As System.Windows.Forms.TextBox
    Friend WithEvents optMale As System.Windows.Forms.RadioButton
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtEmailAddress As System.Windows.Forms.TextBox
    Friend WithEvents txtWebsite As System.Windows.Forms.TextBox
    Friend WithEvents optFemale As System.Windows.Forms.RadioButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtPhoneNo As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents txtDisplayName As System.Windows.Forms.TextBox
    Friend WithEvents VerticalLine1 As Obtaza.Windows.Forms.VerticalLine
    Friend WithEvents txtMiddleName As System.Windows.Forms.TextBox
    Friend WithEvents txtUserName As System.Windows.Forms.TextBox
    Friend WithEvents txtFaxNo As System.Windows.Forms.TextBox
    Friend WithEvents txtJobTitle As System.Windows.Forms.TextBox
    Friend WithEvents txtLastName As System.Windows.Forms.TextBox
    Friend WithEvents txtMobileNo As System.Windows.Forms.TextBox
    Friend WithEvents txtDepartment As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents UserRolesBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents txtPinNumber As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class
