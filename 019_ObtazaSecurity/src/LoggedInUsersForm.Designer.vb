<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LoggedInUsersForm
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
        Me.components = New System.ComponentModel.Container
        Me.InfoPanel1 = New Obtaza.Windows.Forms.InfoPanel
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.btnLogout = New System.Windows.Forms.Button
        Me.btnClose = New System.Windows.Forms.Button
        Me.xgrid = New Obtaza.Windows.Forms.XGrid.XGridControl
        Me.dataRowTemplate1 = New Xceed.Grid.DataRow
        Me.ColumnManagerRow1 = New Xceed.Grid.ColumnManagerRow
        Me.cellColumnManagerRow1LoggedIn = New Xceed.Grid.ColumnManagerCell
        Me.cellColumnManagerRow1BuiltIn = New Xceed.Grid.ColumnManagerCell
        Me.cellColumnManagerRow1DateLastModified = New Xceed.Grid.ColumnManagerCell
        Me.cellColumnManagerRow1Password = New Xceed.Grid.ColumnManagerCell
        Me.cellColumnManagerRow1DatePasswordChanged = New Xceed.Grid.ColumnManagerCell
        Me.cellColumnManagerRow1DateLoggedOut = New Xceed.Grid.ColumnManagerCell
        Me.cellColumnManagerRow1PasswordNeverExpires = New Xceed.Grid.ColumnManagerCell
        Me.cellColumnManagerRow1DateCreated = New Xceed.Grid.ColumnManagerCell
        Me.cellColumnManagerRow1AccountExpiryDate = New Xceed.Grid.ColumnManagerCell
        Me.cellColumnManagerRow1PasswordRenewAfter = New Xceed.Grid.ColumnManagerCell
        Me.cellColumnManagerRow1DateLoggedIn = New Xceed.Grid.ColumnManagerCell
        Me.cellColumnManagerRow1WorkStationName = New Xceed.Grid.ColumnManagerCell
        Me.cellColumnManagerRow1Notes = New Xceed.Grid.ColumnManagerCell
        Me.cellColumnManagerRow1ModifiedBy = New Xceed.Grid.ColumnManagerCell
        Me.cellColumnManagerRow1LoginName = New Xceed.Grid.ColumnManagerCell
        Me.cellColumnManagerRow1SysNotes = New Xceed.Grid.ColumnManagerCell
        Me.cellColumnManagerRow1AllowPasswordChange = New Xceed.Grid.ColumnManagerCell
        Me.cellColumnManagerRow1Fields = New Xceed.Grid.ColumnManagerCell
        Me.cellColumnManagerRow1Disabled = New Xceed.Grid.ColumnManagerCell
        Me.cellColumnManagerRow1ChangePasswordOnNextLogon = New Xceed.Grid.ColumnManagerCell
        Me.cellColumnManagerRow1PasswordRaw = New Xceed.Grid.ColumnManagerCell
        Me.cellColumnManagerRow1RulesWereBroken = New Xceed.Grid.ColumnManagerCell
        Me.cellColumnManagerRow1BrokenRules = New Xceed.Grid.ColumnManagerCell
        Me.cellColumnManagerRow1SysUserID = New Xceed.Grid.ColumnManagerCell
        Me.cellColumnManagerRow1PinNo = New Xceed.Grid.ColumnManagerCell
        Me.cellColumnManagerRow1RecordTimeStamp = New Xceed.Grid.ColumnManagerCell
        Me.BindingSource1 = New System.Windows.Forms.BindingSource(Me.components)
        Me.colPasswordRaw = New Xceed.Grid.DataBoundColumn
        Me.celldataRowTemplate1PasswordRaw = New Xceed.Grid.DataCell
        Me.colSysUserID = New Xceed.Grid.DataBoundColumn
        Me.celldataRowTemplate1SysUserID = New Xceed.Grid.DataCell
        Me.colLoginName = New Xceed.Grid.DataBoundColumn
        Me.celldataRowTemplate1LoginName = New Xceed.Grid.DataCell
        Me.colPassword = New Xceed.Grid.DataBoundColumn
        Me.celldataRowTemplate1Password = New Xceed.Grid.DataCell
        Me.colPinNo = New Xceed.Grid.DataBoundColumn
        Me.celldataRowTemplate1PinNo = New Xceed.Grid.DataCell
        Me.colDisabled = New Xceed.Grid.DataBoundColumn
        Me.celldataRowTemplate1Disabled = New Xceed.Grid.DataCell
        Me.colLoggedIn = New Xceed.Grid.DataBoundColumn
        Me.celldataRowTemplate1LoggedIn = New Xceed.Grid.DataCell
        Me.colWorkStationName = New Xceed.Grid.DataBoundColumn
        Me.celldataRowTemplate1WorkStationName = New Xceed.Grid.DataCell
        Me.colBuiltIn = New Xceed.Grid.DataBoundColumn
        Me.celldataRowTemplate1BuiltIn = New Xceed.Grid.DataCell
        Me.colDateLoggedIn = New Xceed.Grid.DataBoundColumn
        Me.celldataRowTemplate1DateLoggedIn = New Xceed.Grid.DataCell
        Me.colDateLoggedOut = New Xceed.Grid.DataBoundColumn
        Me.celldataRowTemplate1DateLoggedOut = New Xceed.Grid.DataCell
        Me.colAllowPasswordChange = New Xceed.Grid.DataBoundColumn
        Me.celldataRowTemplate1AllowPasswordChange = New Xceed.Grid.DataCell
        Me.colPasswordNeverExpires = New Xceed.Grid.DataBoundColumn
        Me.celldataRowTemplate1PasswordNeverExpires = New Xceed.Grid.DataCell
        Me.colChangePasswordOnNextLogon = New Xceed.Grid.DataBoundColumn
        Me.celldataRowTemplate1ChangePasswordOnNextLogon = New Xceed.Grid.DataCell
        Me.colDatePasswordChanged = New Xceed.Grid.DataBoundColumn
        Me.celldataRowTemplate1DatePasswordChanged = New Xceed.Grid.DataCell
        Me.colPasswordRenewAfter = New Xceed.Grid.DataBoundColumn
        Me.celldataRowTemplate1PasswordRenewAfter = New Xceed.Grid.DataCell
        Me.colAccountExpiryDate = New Xceed.Grid.DataBoundColumn
        Me.celldataRowTemplate1AccountExpiryDate = New Xceed.Grid.DataCell
        Me.colDateLastModified = New Xceed.Grid.DataBoundColumn
        Me.celldataRowTemplate1DateLastModified = New Xceed.Grid.DataCell
        Me.colModifiedBy = New Xceed.Grid.DataBoundColumn
        Me.celldataRowTemplate1ModifiedBy = New Xceed.Grid.DataCell
        Me.colDateCreated = New Xceed.Grid.DataBoundColumn
        Me.celldataRowTemplate1DateCreated = New Xceed.Grid.DataCell
        Me.colNotes = New Xceed.Grid.DataBoundColumn
        Me.celldataRowTemplate1Notes = New Xceed.Grid.DataCell
        Me.colSysNotes = New Xceed.Grid.DataBoundColumn
        Me.celldataRowTemplate1SysNotes = New Xceed.Grid.DataCell
        Me.colRecordTimeStamp = New Xceed.Grid.DataBoundColumn
        Me.celldataRowTemplate1RecordTimeStamp = New Xceed.Grid.DataCell
        Me.colFields = New Xceed.Grid.DataBoundColumn
        Me.celldataRowTemplate1Fields = New Xceed.Grid.DataCell
        Me.colRulesWereBroken = New Xceed.Grid.DataBoundColumn
        Me.celldataRowTemplate1RulesWereBroken = New Xceed.Grid.DataCell
        Me.colBrokenRules = New Xceed.Grid.DataBoundColumn
        Me.celldataRowTemplate1BrokenRules = New Xceed.Grid.DataCell
        Me.Panel1.SuspendLayout()
        CType(Me.xgrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dataRowTemplate1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ColumnManagerRow1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BindingSource1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'InfoPanel1
        '
        Me.InfoPanel1.BackColor = System.Drawing.Color.LightYellow
        Me.InfoPanel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.InfoPanel1.InfoText = "Following is a list of users who are currently logged in"
        Me.InfoPanel1.Location = New System.Drawing.Point(0, 0)
        Me.InfoPanel1.Name = "InfoPanel1"
        Me.InfoPanel1.Size = New System.Drawing.Size(624, 29)
        Me.InfoPanel1.TabIndex = 17
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.btnLogout)
        Me.Panel1.Controls.Add(Me.btnClose)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 340)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(624, 35)
        Me.Panel1.TabIndex = 19
        '
        'btnLogout
        '
        Me.btnLogout.Location = New System.Drawing.Point(12, 5)
        Me.btnLogout.Name = "btnLogout"
        Me.btnLogout.Size = New System.Drawing.Size(75, 23)
        Me.btnLogout.TabIndex = 1
        Me.btnLogout.Text = "Logout User"
        Me.btnLogout.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.Location = New System.Drawing.Point(537, 5)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 0
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'xgrid
        '
        Me.xgrid.ClipCurrentCellSelection = False
        Me.xgrid.Columns.Add(Me.colPasswordRaw)
        Me.xgrid.Columns.Add(Me.colSysUserID)
        Me.xgrid.Columns.Add(Me.colLoginName)
        Me.xgrid.Columns.Add(Me.colPassword)
        Me.xgrid.Columns.Add(Me.colPinNo)
        Me.xgrid.Columns.Add(Me.colDisabled)
        Me.xgrid.Columns.Add(Me.colLoggedIn)
        Me.xgrid.Columns.Add(Me.colWorkStationName)
        Me.xgrid.Columns.Add(Me.colBuiltIn)
        Me.xgrid.Columns.Add(Me.colDateLoggedIn)
        Me.xgrid.Columns.Add(Me.colDateLoggedOut)
        Me.xgrid.Columns.Add(Me.colAllowPasswordChange)
        Me.xgrid.Columns.Add(Me.colPasswordNeverExpires)
        Me.xgrid.Columns.Add(Me.colChangePasswordOnNextLogon)
        Me.xgrid.Columns.Add(Me.colDatePasswordChanged)
        Me.xgrid.Columns.Add(Me.colPasswordRenewAfter)
        Me.xgrid.Columns.Add(Me.colAccountExpiryDate)
        Me.xgrid.Columns.Add(Me.colDateLastModified)
        Me.xgrid.Columns.Add(Me.colModifiedBy)
        Me.xgrid.Columns.Add(Me.colDateCreated)
        Me.xgrid.Columns.Add(Me.colNotes)
        Me.xgrid.Columns.Add(Me.colSysNotes)
        Me.xgrid.Columns.Add(Me.colRecordTimeStamp)
        Me.xgrid.Columns.Add(Me.colFields)
        Me.xgrid.Columns.Add(Me.colRulesWereBroken)
        Me.xgrid.Columns.Add(Me.colBrokenRules)
        Me.xgrid.DataRowTemplate = Me.dataRowTemplate1
        Me.xgrid.DataSource = Me.BindingSource1
        Me.xgrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.xgrid.FixedHeaderRows.Add(Me.ColumnManagerRow1)
        Me.xgrid.InsertionRow = Nothing
        Me.xgrid.Location = New System.Drawing.Point(0, 29)
        Me.xgrid.Name = "xgrid"
        Me.xgrid.ReadOnly = True
        Me.xgrid.ShowFocusRectangle = False
        Me.xgrid.Size = New System.Drawing.Size(624, 311)
        Me.xgrid.TabIndex = 20
        '
        'dataRowTemplate1
        '
        Me.dataRowTemplate1.Cells.Add(Me.celldataRowTemplate1PasswordRaw)
        Me.dataRowTemplate1.Cells.Add(Me.celldataRowTemplate1SysUserID)
        Me.dataRowTemplate1.Cells.Add(Me.celldataRowTemplate1LoginName)
        Me.dataRowTemplate1.Cells.Add(Me.celldataRowTemplate1Password)
        Me.dataRowTemplate1.Cells.Add(Me.celldataRowTemplate1PinNo)
        Me.dataRowTemplate1.Cells.Add(Me.celldataRowTemplate1Disabled)
        Me.dataRowTemplate1.Cells.Add(Me.celldataRowTemplate1LoggedIn)
        Me.dataRowTemplate1.Cells.Add(Me.celldataRowTemplate1WorkStationName)
        Me.dataRowTemplate1.Cells.Add(Me.celldataRowTemplate1BuiltIn)
        Me.dataRowTemplate1.Cells.Add(Me.celldataRowTemplate1DateLoggedIn)
        Me.dataRowTemplate1.Cells.Add(Me.celldataRowTemplate1DateLoggedOut)
        Me.dataRowTemplate1.Cells.Add(Me.celldataRowTemplate1AllowPasswordChange)
        Me.dataRowTemplate1.Cells.Add(Me.celldataRowTemplate1PasswordNeverExpires)
        Me.dataRowTemplate1.Cells.Add(Me.celldataRowTemplate1ChangePasswordOnNextLogon)
        Me.dataRowTemplate1.Cells.Add(Me.celldataRowTemplate1DatePasswordChanged)
        Me.dataRowTemplate1.Cells.Add(Me.celldataRowTemplate1PasswordRenewAfter)
        Me.dataRowTemplate1.Cells.Add(Me.celldataRowTemplate1AccountExpiryDate)
        Me.dataRowTemplate1.Cells.Add(Me.celldataRowTemplate1DateLastModified)
        Me.dataRowTemplate1.Cells.Add(Me.celldataRowTemplate1ModifiedBy)
        Me.dataRowTemplate1.Cells.Add(Me.celldataRowTemplate1DateCreated)
        Me.dataRowTemplate1.Cells.Add(Me.celldataRowTemplate1Notes)
        Me.dataRowTemplate1.Cells.Add(Me.celldataRowTemplate1SysNotes)
        Me.dataRowTemplate1.Cells.Add(Me.celldataRowTemplate1RecordTimeStamp)
        Me.dataRowTemplate1.Cells.Add(Me.celldataRowTemplate1Fields)
        Me.dataRowTemplate1.Cells.Add(Me.celldataRowTemplate1RulesWereBroken)
        Me.dataRowTemplate1.Cells.Add(Me.celldataRowTemplate1BrokenRules)
        Me.dataRowTemplate1.Height = 21
        '
        'ColumnManagerRow1
        '
        Me.ColumnManagerRow1.Cells.Add(Me.cellColumnManagerRow1PasswordRaw)
        Me.ColumnManagerRow1.Cells.Add(Me.cellColumnManagerRow1SysUserID)
        Me.ColumnManagerRow1.Cells.Add(Me.cellColumnManagerRow1LoginName)
        Me.ColumnManagerRow1.Cells.Add(Me.cellColumnManagerRow1Password)
        Me.ColumnManagerRow1.Cells.Add(Me.cellColumnManagerRow1PinNo)
        Me.ColumnManagerRow1.Cells.Add(Me.cellColumnManagerRow1Disabled)
        Me.ColumnManagerRow1.Cells.Add(Me.cellColumnManagerRow1LoggedIn)
        Me.ColumnManagerRow1.Cells.Add(Me.cellColumnManagerRow1WorkStationName)
        Me.ColumnManagerRow1.Cells.Add(Me.cellColumnManagerRow1BuiltIn)
        Me.ColumnManagerRow1.Cells.Add(Me.cellColumnManagerRow1DateLoggedIn)
        Me.ColumnManagerRow1.Cells.Add(Me.cellColumnManagerRow1DateLoggedOut)
        Me.ColumnManagerRow1.Cells.Add(Me.cellColumnManagerRow1AllowPasswordChange)
        Me.ColumnManagerRow1.Cells.Add(Me.cellColumnManagerRow1PasswordNeverExpires)
        Me.ColumnManagerRow1.Cells.Add(Me.cellColumnManagerRow1ChangePasswordOnNextLogon)
        Me.ColumnManagerRow1.Cells.Add(Me.cellColumnManagerRow1DatePasswordChanged)
        Me.ColumnManagerRow1.Cells.Add(Me.cellColumnManagerRow1PasswordRenewAfter)
        Me.ColumnManagerRow1.Cells.Add(Me.cellColumnManagerRow1AccountExpiryDate)
        Me.ColumnManagerRow1.Cells.Add(Me.cellColumnManagerRow1DateLastModified)
        Me.ColumnManagerRow1.Cells.Add(Me.cellColumnManagerRow1ModifiedBy)
        Me.ColumnManagerRow1.Cells.Add(Me.cellColumnManagerRow1DateCreated)
        Me.ColumnManagerRow1.Cells.Add(Me.cellColumnManagerRow1Notes)
        Me.ColumnManagerRow1.Cells.Add(Me.cellColumnManagerRow1SysNotes)
        Me.ColumnManagerRow1.Cells.Add(Me.cellColumnManagerRow1RecordTimeStamp)
        Me.ColumnManagerRow1.Cells.Add(Me.cellColumnManagerRow1Fields)
        Me.ColumnManagerRow1.Cells.Add(Me.cellColumnManagerRow1RulesWereBroken)
        Me.ColumnManagerRow1.Cells.Add(Me.cellColumnManagerRow1BrokenRules)
        Me.cellColumnManagerRow1LoggedIn.Initialize("LoggedIn")
        Me.cellColumnManagerRow1BuiltIn.Initialize("BuiltIn")
        Me.cellColumnManagerRow1DateLastModified.Initialize("DateLastModified")
        Me.cellColumnManagerRow1Password.Initialize("Password")
        Me.cellColumnManagerRow1DatePasswordChanged.Initialize("DatePasswordChanged")
        Me.cellColumnManagerRow1DateLoggedOut.Initialize("DateLoggedOut")
        Me.cellColumnManagerRow1PasswordNeverExpires.Initialize("PasswordNeverExpires")
        Me.cellColumnManagerRow1DateCreated.Initialize("DateCreated")
        Me.cellColumnManagerRow1AccountExpiryDate.Initialize("AccountExpiryDate")
        Me.cellColumnManagerRow1PasswordRenewAfter.Initialize("PasswordRenewAfter")
        Me.cellColumnManagerRow1DateLoggedIn.Initialize("DateLoggedIn")
        Me.cellColumnManagerRow1WorkStationName.Initialize("WorkStationName")
        Me.cellColumnManagerRow1Notes.Initialize("Notes")
        Me.cellColumnManagerRow1ModifiedBy.Initialize("ModifiedBy")
        Me.cellColumnManagerRow1LoginName.Initialize("LoginName")
        Me.cellColumnManagerRow1SysNotes.Initialize("SysNotes")
        Me.cellColumnManagerRow1AllowPasswordChange.Initialize("AllowPasswordChange")
        Me.cellColumnManagerRow1Fields.Initialize("Fields")
        Me.cellColumnManagerRow1Disabled.Initialize("Disabled")
        Me.cellColumnManagerRow1ChangePasswordOnNextLogon.Initialize("ChangePasswordOnNextLogon")
        Me.cellColumnManagerRow1PasswordRaw.Initialize("PasswordRaw")
        Me.cellColumnManagerRow1RulesWereBroken.Initialize("RulesWereBroken")
        Me.cellColumnManagerRow1BrokenRules.Initialize("BrokenRules")
        Me.cellColumnManagerRow1SysUserID.Initialize("SysUserID")
        Me.cellColumnManagerRow1PinNo.Initialize("PinNo")
        Me.cellColumnManagerRow1RecordTimeStamp.Initialize("RecordTimeStamp")
        '
        'BindingSource1
        '
        Me.BindingSource1.DataSource = GetType(Obtaza.Security.SysLogins)
        '
        'colPasswordRaw
        '
        Me.colPasswordRaw.Title = "PasswordRaw"
        Me.colPasswordRaw.VisibleIndex = 0
        Me.colPasswordRaw.Initialize("PasswordRaw")
        Me.celldataRowTemplate1PasswordRaw.Initialize("PasswordRaw")
        '
        'colSysUserID
        '
        Me.colSysUserID.Title = "SysUserID"
        Me.colSysUserID.VisibleIndex = 1
        Me.colSysUserID.Initialize("SysUserID")
        Me.celldataRowTemplate1SysUserID.Initialize("SysUserID")
        '
        'colLoginName
        '
        Me.colLoginName.Title = "LoginName"
        Me.colLoginName.VisibleIndex = 2
        Me.colLoginName.Initialize("LoginName")
        Me.celldataRowTemplate1LoginName.Initialize("LoginName")
        '
        'colPassword
        '
        Me.colPassword.Title = "Password"
        Me.colPassword.VisibleIndex = 3
        Me.colPassword.Initialize("Password")
        Me.celldataRowTemplate1Password.Initialize("Password")
        '
        'colPinNo
        '
        Me.colPinNo.Title = "PinNo"
        Me.colPinNo.VisibleIndex = 4
        Me.colPinNo.Initialize("PinNo")
        Me.celldataRowTemplate1PinNo.Initialize("PinNo")
        '
        'colDisabled
        '
        Me.colDisabled.Title = "Disabled"
        Me.colDisabled.VisibleIndex = 5
        Me.colDisabled.Initialize("Disabled")
        Me.celldataRowTemplate1Disabled.Initialize("Disabled")
        '
        'colLoggedIn
        '
        Me.colLoggedIn.Title = "LoggedIn"
        Me.colLoggedIn.VisibleIndex = 6
        Me.colLoggedIn.Initialize("LoggedIn")
        Me.celldataRowTemplate1LoggedIn.Initialize("LoggedIn")
        '
        'colWorkStationName
        '
        Me.colWorkStationName.Title = "WorkStationName"
        Me.colWorkStationName.VisibleIndex = 7
        Me.colWorkStationName.Initialize("WorkStationName")
        Me.celldataRowTemplate1WorkStationName.Initialize("WorkStationName")
        '
        'colBuiltIn
        '
        Me.colBuiltIn.Title = "BuiltIn"
        Me.colBuiltIn.VisibleIndex = 8
        Me.colBuiltIn.Initialize("BuiltIn")
        Me.celldataRowTemplate1BuiltIn.Initialize("BuiltIn")
        '
        'colDateLoggedIn
        '
        Me.colDateLoggedIn.Title = "DateLoggedIn"
        Me.colDateLoggedIn.VisibleIndex = 9
        Me.colDateLoggedIn.Initialize("DateLoggedIn")
        Me.celldataRowTemplate1DateLoggedIn.Initialize("DateLoggedIn")
        '
        'colDateLoggedOut
        '
        Me.colDateLoggedOut.Title = "DateLoggedOut"
        Me.colDateLoggedOut.VisibleIndex = 10
        Me.colDateLoggedOut.Initialize("DateLoggedOut")
        Me.celldataRowTemplate1DateLoggedOut.Initialize("DateLoggedOut")
        '
        'colAllowPasswordChange
        '
        Me.colAllowPasswordChange.Title = "AllowPasswordChange"
        Me.colAllowPasswordChange.VisibleIndex = 11
        Me.colAllowPasswordChange.Initialize("AllowPasswordChange")
        Me.celldataRowTemplate1AllowPasswordChange.Initialize("AllowPasswordChange")
        '
        'colPasswordNeverExpires
        '
        Me.colPasswordNeverExpires.Title = "PasswordNeverExpires"
        Me.colPasswordNeverExpires.VisibleIndex = 12
        Me.colPasswordNeverExpires.Initialize("PasswordNeverExpires")
        Me.celldataRowTemplate1PasswordNeverExpires.Initialize("PasswordNeverExpires")
        '
        'colChangePasswordOnNextLogon
        '
        Me.colChangePasswordOnNextLogon.Title = "ChangePasswordOnNextLogon"
        Me.colChangePasswordOnNextLogon.VisibleIndex = 13
        Me.colChangePasswordOnNextLogon.Initialize("ChangePasswordOnNextLogon")
        Me.celldataRowTemplate1ChangePasswordOnNextLogon.Initialize("ChangePasswordOnNextLogon")
        '
        'colDatePasswordChanged
        '
        Me.colDatePasswordChanged.Title = "DatePasswordChanged"
        Me.colDatePasswordChanged.VisibleIndex = 14
        Me.colDatePasswordChanged.Initialize("DatePasswordChanged")
        Me.celldataRowTemplate1DatePasswordChanged.Initialize("DatePasswordChanged")
        '
        'colPasswordRenewAfter
        '
        Me.colPasswordRenewAfter.Title = "PasswordRenewAfter"
        Me.colPasswordRenewAfter.VisibleIndex = 15
        Me.colPasswordRenewAfter.Initialize("PasswordRenewAfter")
        Me.celldataRowTemplate1PasswordRenewAfter.Initialize("PasswordRenewAfter")
        '
        'colAccountExpiryDate
        '
        Me.colAccountExpiryDate.Title = "AccountExpiryDate"
        Me.colAccountExpiryDate.VisibleIndex = 16
        Me.colAccountExpiryDate.Initialize("AccountExpiryDate")
        Me.celldataRowTemplate1AccountExpiryDate.Initialize("AccountExpiryDate")
        '
        'colDateLastModified
        '
        Me.colDateLastModified.Title = "DateLastModified"
        Me.colDateLastModified.VisibleIndex = 17
        Me.colDateLastModified.Initialize("DateLastModified")
        Me.celldataRowTemplate1DateLastModified.Initialize("DateLastModified")
        '
        'colModifiedBy
        '
        Me.colModifiedBy.Title = "ModifiedBy"
        Me.colModifiedBy.VisibleIndex = 18
        Me.colModifiedBy.Initialize("ModifiedBy")
        Me.celldataRowTemplate1ModifiedBy.Initialize("ModifiedBy")
        '
        'colDateCreated
        '
        Me.colDateCreated.Title = "DateCreated"
        Me.colDateCreated.VisibleIndex = 19
        Me.colDateCreated.Initialize("DateCreated")
        Me.celldataRowTemplate1DateCreated.Initialize("DateCreated")
        '
        'colNotes
        '
        Me.colNotes.Title = "Notes"
        Me.colNotes.VisibleIndex = 20
        Me.colNotes.Initialize("Notes")
        Me.celldataRowTemplate1Notes.Initialize("Notes")
        '
        'colSysNotes
        '
        Me.colSysNotes.Title = "SysNotes"
        Me.colSysNotes.VisibleIndex = 21
        Me.colSysNotes.Initialize("SysNotes")
        Me.celldataRowTemplate1SysNotes.Initialize("SysNotes")
        '
        'colRecordTimeStamp
        '
        Me.colRecordTimeStamp.Title = "RecordTimeStamp"
        Me.colRecordTimeStamp.VisibleIndex = 22
        Me.colRecordTimeStamp.Initialize("RecordTimeStamp")
        Me.celldataRowTemplate1RecordTimeStamp.Initialize("RecordTimeStamp")
        '
        'colFields
        '
        Me.colFields.Title = "Fields"
        Me.colFields.VisibleIndex = 23
        Me.colFields.Initialize("Fields")
        Me.celldataRowTemplate1Fields.Initialize("Fields")
        '
        'colRulesWereBroken
        '
        Me.colRulesWereBroken.Title = "RulesWereBroken"
        Me.colRulesWereBroken.VisibleIndex = 24
        Me.colRulesWereBroken.Initialize("RulesWereBroken")
        Me.celldataRowTemplate1RulesWereBroken.Initialize("RulesWereBroken")
        '
        'colBrokenRules
        '
        Me.colBrokenRules.Title = "BrokenRules"
        Me.colBrokenRules.VisibleIndex = 25
        Me.colBrokenRules.Initialize("BrokenRules")
        Me.celldataRowTemplate1BrokenRules.Initialize("BrokenRules")
        '
        'LoggedInUsersForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(624, 375)
        Me.Controls.Add(Me.xgrid)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.InfoPanel1)
        Me.Name = "LoggedInUsersForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Logged In Users"
        Me.Panel1.ResumeLayout(False)
        CType(Me.xgrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dataRowTemplate1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ColumnManagerRow1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BindingSource1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents InfoPanel1 As Obtaza.Windows.Forms.InfoPanel
    Friend WithEvents BindingSource1 As System.Windows.Forms.BindingSource
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents btnLogout As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents xgrid As Obtaza.Windows.Forms.XGrid.XGridControl
    Friend WithEvents dataRowTemplate1 As Xceed.Grid.DataRow
    Friend WithEvents ColumnManagerRow1 As Xceed.Grid.ColumnManagerRow
    Friend WithEvents cellColumnManagerRow1LoggedIn As Xceed.Grid.ColumnManagerCell
    Friend WithEvents cellColumnManagerRow1BuiltIn As Xceed.Grid.ColumnManagerCell
    Friend WithEvents cellColumnManagerRow1DateLastModified As Xceed.Grid.ColumnManagerCell
    Friend WithEvents cellColumnManagerRow1Password As Xceed.Grid.ColumnManagerCell
    Friend WithEvents cellColumnManagerRow1DatePasswordChanged As Xceed.Grid.ColumnManagerCell
    Friend WithEvents cellColumnManagerRow1DateLoggedOut As Xceed.Grid.ColumnManagerCell
    Friend WithEvents cellColumnManagerRow1PasswordNeverExpires As Xceed.Grid.ColumnManagerCell
    Friend WithEvents cellColumnManagerRow1DateCreated As Xceed.Grid.ColumnManagerCell
    Friend WithEvents cellColumnManagerRow1AccountExpiryDate As Xceed.Grid.ColumnManagerCell
    Friend WithEvents cellColumnManagerRow1PasswordRenewAfter As Xceed.Grid.ColumnManagerCell
    Friend WithEvents cellColumnManagerRow1DateLoggedIn As Xceed.Grid.ColumnManagerCell
    Friend WithEvents cellColumnManagerRow1WorkStationName As Xceed.Grid.ColumnManagerCell
    Friend WithEvents cellColumnManagerRow1Notes As Xceed.Grid.ColumnManagerCell
    Friend WithEvents cellColumnManagerRow1ModifiedBy As Xceed.Grid.ColumnManagerCell
    Friend WithEvents cellColumnManagerRow1LoginName As Xceed.Grid.ColumnManagerCell
    Friend WithEvents cellColumnManagerRow1SysNotes As Xceed.Grid.ColumnManagerCell
    Friend WithEvents cellColumnManagerRow1AllowPasswordChange As Xceed.Grid.ColumnManagerCell
    Friend WithEvents cellColumnManagerRow1Fields As Xceed.Grid.ColumnManagerCell
    Friend WithEvents cellColumnManagerRow1Disabled As Xceed.Grid.ColumnManagerCell
    Friend WithEvents cellColumnManagerRow1ChangePasswordOnNextLogon As Xceed.Grid.ColumnManagerCell
    Friend WithEvents cellColumnManagerRow1PasswordRaw As Xceed.Grid.ColumnManagerCell
    Friend WithEvents cellColumnManagerRow1RulesWereBroken As Xceed.Grid.ColumnManagerCell
    Friend WithEvents cellColumnManagerRow1BrokenRules As Xceed.Grid.ColumnManagerCell
    Friend WithEvents cellColumnManagerRow1SysUserID As Xceed.Grid.ColumnManagerCell
    Friend WithEvents cellColumnManagerRow1PinNo As Xceed.Grid.ColumnManagerCell
    Friend WithEvents cellColumnManagerRow1RecordTimeStamp As Xceed.Grid.ColumnManagerCell
    Friend WithEvents colPasswordRaw As Xceed.Grid.DataBoundColumn
    Friend WithEvents colSysUserID As Xceed.Grid.DataBoundColumn
    Friend WithEvents colLoginName As Xceed.Grid.DataBoundColumn
    Friend WithEvents colPassword As Xceed.Grid.DataBoundColumn
    Friend WithEvents colPinNo As Xceed.Grid.DataBoundColumn
    Friend WithEvents colDisabled As Xceed.Grid.DataBoundColumn
    Friend WithEvents colLoggedIn As Xceed.Grid.DataBoundColumn
    Friend WithEvents colWorkStationName As Xceed.Grid.DataBoundColumn
    Friend WithEvents colBuiltIn As Xceed.Grid.DataBoundColumn
    Friend WithEvents colDateLoggedIn As Xceed.Grid.DataBoundColumn
    Friend WithEvents colDateLoggedOut As Xceed.Grid.DataBoundColumn
    Friend WithEvents colAllowPasswordChange As Xceed.Grid.DataBoundColumn
    Friend WithEvents colPasswordNeverExpires As Xceed.Grid.DataBoundColumn
    Friend WithEvents colChangePasswordOnNextLogon As Xceed.Grid.DataBoundColumn
    Friend WithEvents colDatePasswordChanged As Xceed.Grid.DataBoundColumn
    Friend WithEvents colPasswordRenewAfter As Xceed.Grid.DataBoundColumn
    Friend WithEvents colAccountExpiryDate As Xceed.Grid.DataBoundColumn
    Friend WithEvents colDateLastModified As Xceed.Grid.DataBoundColumn
    Friend WithEvents colModifiedBy As Xceed.Grid.DataBoundColumn
    Friend WithEvents colDateCreated As Xceed.Grid.DataBoundColumn
    Friend WithEvents colNotes As Xceed.Grid.DataBoundColumn
    Friend WithEvents colSysNotes As Xceed.Grid.DataBoundColumn
    Friend WithEvents colRecordTimeStamp As Xceed.Grid.DataBoundColumn
    Friend WithEvents colFields As Xceed.Grid.DataBoundColumn
    Friend WithEvents colRulesWereBroken As Xceed.Grid.DataBoundColumn
    Friend WithEvents colBrokenRules As Xceed.Grid.DataBoundColumn
    Friend WithEvents celldataRowTemplate1PasswordRaw As Xceed.Grid.DataCell
    Friend WithEvents celldataRowTemplate1SysUserID As Xceed.Grid.DataCell
    Friend WithEvents celldataRowTemplate1LoginName As Xceed.Grid.DataCell
    Friend WithEvents celldataRowTemplate1Password As Xceed.Grid.DataCell
    Friend WithEvents celldataRowTemplate1PinNo As Xceed.Grid.DataCell
    Friend WithEvents celldataRowTemplate1Disabled As Xceed.Grid.DataCell
    Friend WithEvents celldataRowTemplate1LoggedIn As Xceed.Grid.DataCell
    Friend WithEvents celldataRowTemplate1WorkStationName As Xceed.Grid.DataCell
    Friend WithEvents celldataRowTemplate1BuiltIn As Xceed.Grid.DataCell
    Friend WithEvents celldataRowTemplate1DateLoggedIn As Xceed.Grid.DataCell
    Friend WithEvents celldataRowTemplate1DateLoggedOut As Xceed.Grid.DataCell
    Friend WithEvents celldataRowTemplate1AllowPasswordChange As Xceed.Grid.DataCell
    Friend WithEvents celldataRowTemplate1PasswordNeverExpires As Xceed.Grid.DataCell
    Friend WithEvents celldataRowTemplate1ChangePasswordOnNextLogon As Xceed.Grid.DataCell
    Friend WithEvents celldataRowTemplate1DatePasswordChanged As Xceed.Grid.DataCell
    Friend WithEvents celldataRowTemplate1PasswordRenewAfter As Xceed.Grid.DataCell
    Friend WithEvents celldataRowTemplate1AccountExpiryDate As Xceed.Grid.DataCell
    Friend WithEvents celldataRowTemplate1DateLastModified As Xceed.Grid.DataCell
    Friend WithEvents celldataRowTemplate1ModifiedBy As Xceed.Grid.DataCell
    Friend WithEvents celldataRowTemplate1DateCreated As Xceed.Grid.DataCell
    Friend WithEvents celldataRowTemplate1Notes As Xceed.Grid.DataCell
    Friend WithEvents celldataRowTemplate1SysNotes As Xceed.Grid.DataCell
    Friend WithEvents celldataRowTemplate1RecordTimeStamp As Xceed.Grid.DataCell
    Friend WithEvents celldataRowTemplate1Fields As Xceed.Grid.DataCell
    Friend WithEvents celldataRowTemplate1RulesWereBroken As Xceed.Grid.DataCell
    Friend WithEvents celldataRowTemplate1BrokenRules As Xceed.Grid.DataCell
End Class
