Imports Obtaza.Security
Imports Obtaza.Security.Views

Namespace Security

    ''' <summary>
    ''' The menu-rights job through ManageMenuForm, opened as the example opens it.
    ''' </summary>
    <Collection("WindowsForms")>
    Public Class MenuRightsTests

        <Fact>
        Public Sub ItemsAddedOneByOneAreSaved()
            Dim role As SysRole = SecurityDatabase.AddRole()
            Dim form As New ManageMenuForm
            form.InitializeForm(role.SysRoleID)
            Using driver As New WindowsForms.FormDriver(form)
                Dim menu = driver.Find(Of System.Windows.Forms.TreeView)("tvMenu")
                Dim tools As System.Windows.Forms.TreeNode = menu.Nodes.Cast(Of System.Windows.Forms.TreeNode)().Single(Function(n) n.Text = "Tools")
                For Each item As String In {"Query builder", "Log files"}
                    menu.SelectedNode = tools.Nodes.Cast(Of System.Windows.Forms.TreeNode)().Single(Function(n) n.Text = item)
                    driver.Find(Of System.Windows.Forms.Button)("btnAdd").PerformClick()
                Next
                driver.Find(Of Obtaza.Windows.Forms.Button)("btnSave").PerformClick()

                Assert.Equal(1, driver.MessageBoxes)
            End Using

            Dim groups As RoleMenuGroupViews = role.MenuGroups()
            Assert.Equal("Tools", groups.Single().MenuText)
            Assert.Equal({"Log files", "Query builder"}, groups(0).MenuGroupItems().Select(Function(i) i.MenuText).OrderBy(Function(t) t).ToArray())
        End Sub

    End Class

End Namespace
