Imports Obtaza.Data.Core
Imports Obtaza.Security
Imports Obtaza.Security.Views
Imports Obtaza.Windows.Forms

Namespace Security

    ''' <summary>
    ''' The user, login, role and menu-rights jobs of Obtaza.Security through the SQL Server stand-in.
    ''' </summary>
    Public Class SecurityJobsTests

        <Fact>
        Public Sub AddedUserIsReadBackWithItsLogin()
            ' AddUser connects first, so each test can run on its own in any order.
            Dim user As SysUser = SecurityDatabase.AddUser()

            Dim users As New SysUsers
            users.Load(user.SysUserId)
            Dim logins As New SysLogins
            logins.Load(user.SysUserId)

            Assert.Equal(user.Username, users(0).Username)
            Assert.Equal(user.Username, logins(0).LoginName)
            ' A freshly added user's login comes back disabled, with the user's name as its login
            ' name.
            Assert.True(logins(0).Disabled)
        End Sub

        <Fact>
        Public Sub ChangedPasswordIsStoredEncrypted()
            Dim user As SysUser = SecurityDatabase.AddUser()

            Using form As New ChangePasswordForm
                form.InitializeForm(user.SysUserId)
                Using driver As New WindowsForms.FormDriver(form)
                    driver.Find(Of System.Windows.Forms.TextBox)("NewPasswordTextBox").Text = "s3cret"
                    driver.Find(Of System.Windows.Forms.TextBox)("ConfirmTextBox").Text = "s3cret"
                    ' Clicking OK makes the form store the password, which is then read back
                    ' through a new collection.
                    driver.Find(Of System.Windows.Forms.Button)("OkButton").PerformClick()
                End Using
            End Using

            Dim logins As New SysLogins
            logins.Load(user.SysUserId)
            Assert.NotEqual("s3cret", logins(0).Password)
            ' Password holds the encrypted text, while PasswordRaw decrypts it back to what was
            ' typed; ChangePasswordOnNextLogon is cleared as ChangePassword does.
            Assert.Equal("s3cret", logins(0).PasswordRaw)
            Assert.False(logins(0).ChangePasswordOnNextLogon)
        End Sub

        <Fact>
        Public Sub UserSavedInEditModeKeepsItsCreationDate()
            Dim user As SysUser = SecurityDatabase.AddUser()
            user.DisplayName = "Test User"
            ' A fixed past creation date is saved first, so a form that rewrote it on saving would
            ' fail the last assertion.
            user.DateCreated = New DateTime(2020, 1, 2)
            user.Update()

            Using form As New ManageUserForm
                form.InitializeForm(user.SysUserId)
                Using driver As New WindowsForms.FormDriver(form)
                    Dim jobTitle As System.Windows.Forms.TextBox = driver.Find(Of System.Windows.Forms.TextBox)("txtJobTitle")
                    jobTitle.Text = "Clerk"
                    ' Leave is raised on the box before Save, as a user tabbing out of it would.
                    driver.Leave(jobTitle)
                    driver.Find(Of Obtaza.Windows.Forms.Button)("btnSave").PerformClick()
                End Using
            End Using

            Dim users As New SysUsers
            users.Load(user.SysUserId)
            Assert.Equal("Clerk", users(0).JobTitle)
            Assert.Equal(New DateTime(2020, 1, 2), users(0).DateCreated)
        End Sub

        <Fact>
        Public Sub RoleIsGivenAndRemoved()
            Dim user As SysUser = SecurityDatabase.AddUser()
            Dim role As SysRole = SecurityDatabase.AddRole()

            Dim userRoles As New UserRoles
            Dim userRole As UserRole = userRoles.AddNew()
            userRole.SysUserID = user.SysUserId
            userRole.SysRoleID = role.SysRoleID
            userRole.DateAdded = DateTime.Now
            userRole.LoginName = SecurityManager.LoginName
            ' The UserRole row links the user and the role; Delete below removes it by that same
            ' pair of ids.
            userRole.Update()
            Assert.Equal(role.RoleName, user.Roles()(0).RoleName)

            userRoles.Delete(user.SysUserId, role.SysRoleID)
            Assert.Empty(user.Roles())
        End Sub

        <Fact>
        Public Sub RoleMenuRightsAreSavedAndReadBack()
            Dim role As SysRole = SecurityDatabase.AddRole()

            ' The group row and its item row are written under one transaction and read back only
            ' after Commit.
            Obtaza.Security.Application.DataServer.BeginTransaction()
            Dim group As RoleMenuGroup = New RoleMenuGroups().AddNew()
            group.SysRoleId = role.SysRoleID
            ' Group 2 and item 201 are the menu entries the assertions expect to read as Tools and
            ' Query builder.
            group.SysMenuGroupNo = 2
            group.AddedBy = SecurityManager.LoginName
            group.DateAdded = DateTime.Now
            group.Update()
            Dim item As RoleMenuGroupItem = New RoleMenuGroupItems().AddNew()
            item.SysRoleId = role.SysRoleID
            item.SysMenuGroupNo = 2
            item.SysMenuGroupItemNo = 201
            item.AddedBy = SecurityManager.LoginName
            item.DateAdded = DateTime.Now
            item.Update()
            Obtaza.Security.Application.DataServer.Commit()

            Dim groups As RoleMenuGroupViews = role.MenuGroups()
            Assert.Equal("Tools", groups(0).MenuText)
            Assert.Equal("Query builder", groups(0).MenuGroupItems()(0).MenuText)
        End Sub

        <Fact>
        Public Sub RenumberedMenuItemUpdatesTheRowItWasLoadedFrom()
            SecurityDatabase.Connect()
            ' Doubling a number from 1000 to 8999 gives an even first number between 2000 and
            ' 17998, and first + 1 is its neighbour; for 4321, the rows are 8642 and 8643.
            Dim first As Integer = New Random().Next(1000, 9000) * 2
            Dim items As New PersistentSysMenuGroupItemCollection(Of MenuItem)(Obtaza.Security.Application.DataServer)
            Try
                For Each number As Integer In {first, first + 1}
                    Dim item As MenuItem = items.AddNew()
                    item.SysMenuGroupNo = 2
                    item.SysMenuGroupItemNo = number
                    item.MenuName = "mnu" & number
                    item.MenuText = "Item " & number
                    item.ToolTipText = "Tip"
                    item.Update()
                Next
                ' The first item takes the second item's number; with 8642 and 8643, the row
                ' stored under 8643 must still read Item 8643, so the update has to hit the row
                ' keyed 8642 that the item was loaded from.
                items(0).SysMenuGroupItemNo = first + 1
                items(0).MenuText = "Renumbered"
                items(0).Update()

                Dim stored As New PersistentSysMenuGroupItemCollection(Of MenuItem)(Obtaza.Security.Application.DataServer)
                stored.Load(2, first + 1)
                Assert.Equal("Item " & (first + 1), stored(0).MenuText)
            Finally
                ' Both rows are deleted even when an assertion fails, so later runs do not meet
                ' them.
                items.Delete(2, first)
                items.Delete(2, first + 1)
            End Try
        End Sub

        <Fact>
        Public Sub LoggedInUserIsLoggedOut()
            Dim login As SysLogin = SecurityDatabase.AddUser().LoginDetails
            login.LoggedIn = True
            login.WorkStationName = Environment.MachineName
            login.DateLoggedIn = DateTime.Now
            ' Saving LoggedIn as True is what lets GetLoggedInUsers find this login.
            login.Update()
            Dim manager As New SecurityManager
            Assert.Contains(manager.GetLoggedInUsers(), Function(l) l.SysUserID = login.SysUserID)

            ' LogOutUser returns True only because the login was saved as logged in above.
            Assert.True(login.LogOutUser())

            Assert.DoesNotContain(manager.GetLoggedInUsers(), Function(l) l.SysUserID = login.SysUserID)
        End Sub

        <Fact>
        Public Sub QueryBuilderListsValuesFromTheServer()
            SecurityDatabase.Connect()
            Dim userField As New QueryField("SysUserId", "User", GetType(Integer))
            userField.ValueItemSql = "SELECT Username AS ItemText, SysUserId AS ItemKey FROM SysUser"
            Dim nameField As New QueryField("Username", "User name", GetType(String))
            nameField.ValueItemSql = "SELECT Username AS ItemText, Username AS ItemKey FROM SysUser"
            Dim fields As New QueryFieldsCollection
            fields.Add(userField)
            fields.Add(nameField)

            Dim form As New QueryBuilder
            form.QueryFields = fields
            form.InitializeForm()
            Using driver As New WindowsForms.FormDriver(form)
                Dim fieldList As System.Windows.Forms.ComboBox = driver.Find(Of System.Windows.Forms.ComboBox)("cboFields")
                ' Choosing the integer field fills cboValue1 from its ValueItemSql, which must
                ' list the server's admin user.
                fieldList.SelectedIndex = 0

                Dim values As System.Windows.Forms.ComboBox = driver.Find(Of System.Windows.Forms.ComboBox)("cboValue1")
                Assert.Contains(values.Items.Cast(Of DataValueItem)(), Function(v) v.ItemText = "admin")

                ' A text key picked from the list is quoted in the clause.
                fieldList.SelectedIndex = 1
                ' The second field's key is text, so the picked value appears quoted in the
                ' clause.
                values.SelectedItem = values.Items.Cast(Of DataValueItem)().Single(Function(v) v.ItemText = "admin")
                driver.Leave(values)
                driver.Find(Of System.Windows.Forms.Button)("btnOK").PerformClick()
                Assert.Equal("WHERE (Username = 'admin')", form.WhereClause)
            End Using
        End Sub

    End Class

End Namespace
