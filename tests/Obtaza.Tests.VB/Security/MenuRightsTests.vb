Imports Obtaza.Security
Imports Obtaza.Security.Views

Namespace Security

    ''' <summary>
    ''' The menu-rights job through ManageMenuForm, opened as the example opens it.
    ''' </summary>
    <Collection("WindowsForms")>
    Public Class MenuRightsTests

        <Fact>
        Public Sub ItemsAddedAndRemovedOneByOneAreSaved()
            Dim role As SysRole = SecurityDatabase.AddRole()
            EditAndSave(role, "tvMenu", "btnAdd", "Query builder", "Log files")
            Dim groups As RoleMenuGroupViews = role.MenuGroups()
            Assert.Equal("Tools", groups.Single().MenuText)
            Assert.Equal({"Log files", "Query builder"}, groups(0).MenuGroupItems().Select(Function(i) i.MenuText).OrderBy(Function(t) t).ToArray())

            ' An item under a group is removed on its own; the group goes with its last item.
            EditAndSave(role, "tvSelected", "btnRemove", "Query builder")
            Assert.Equal({"Log files"}, role.MenuGroups().Single().MenuGroupItems().Select(Function(i) i.MenuText).ToArray())
            EditAndSave(role, "tvSelected", "btnRemove", "Log files")
            Assert.Empty(role.MenuGroups())
        End Sub

        ''' <summary>Opens the role's rights, selects each Tools item of the tree given, clicks the button, saves.</summary>
        Private Shared Sub EditAndSave(ByVal role As SysRole, ByVal treeName As String, ByVal buttonName As String, ByVal ParamArray items As String())
            Dim form As New ManageMenuForm
            form.InitializeForm(role.SysRoleID)
            Using driver As New WindowsForms.FormDriver(form)
                Dim tree = driver.Find(Of System.Windows.Forms.TreeView)(treeName)
                For Each item As String In items
                    Dim tools As System.Windows.Forms.TreeNode = tree.Nodes.Cast(Of System.Windows.Forms.TreeNode)().Single(Function(n) n.Text = "Tools")
                    tree.SelectedNode = tools.Nodes.Cast(Of System.Windows.Forms.TreeNode)().Single(Function(n) n.Text = item)
                    driver.Find(Of System.Windows.Forms.Button)(buttonName).PerformClick()
                Next
                driver.Find(Of Obtaza.Windows.Forms.Button)("btnSave").PerformClick()

                Assert.Equal(1, driver.MessageBoxes)
            End Using
        End Sub

    End Class

End Namespace
