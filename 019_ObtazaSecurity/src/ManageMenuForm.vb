' Lets a user choose which menu groups and menu items one role may use. Two trees are shown:
' tvMenu holds every group with its items, and tvSelected holds the role's grant. InitializeForm
' must run first because it sets _oRole, which both the tree setup and the save read. The add and
' remove buttons change only tvSelected. Saving replaces the role's stored rows with the tree's
' contents inside one transaction, turning the string node keys back into group and item numbers.
Imports Obtaza.Security.Views
Imports Obtaza.Windows.Forms

Public Class ManageMenuForm

#Region "Private Declarations"
    ''' <summary>
    ''' The role being edited, set by InitializeForm and read when the trees are built and when
    ''' saving.
    ''' </summary>
    Private _oRole As SysRole

#End Region

#Region "Public Methods"

    Public Overloads Sub InitializeForm(ByVal roleId As Integer)
        MyBase.InitializeForm(True)
        Dim roles As New SysRoles
        roles.Load(roleId)
        ' Only the first role that was loaded is used.
        _oRole = roles(0)
        Me.AllowedRoleHeader.Text = String.Format("Features allowed for {0}", _oRole.RoleName)
        Me.FormMode = FormDisplayMode.Edit
        ' Built-in roles are switched to read-only; every other role stays in Edit mode.
        If _oRole.BuiltIn Then
            Me.FormMode = FormDisplayMode.ReadOnly
        End If
    End Sub

    ''' <summary>
    ''' Edit shows the role's menu rights as the view modes do.
    ''' </summary>
    Protected Overrides Sub OnInitializeFormEditMode()
        MyBase.OnInitializeFormEditMode()
        ' Edit mode builds its trees with the view-mode code, passing View as the previous state
        ' and Edit as the current one.
        OnInitializeFormViewMode(FormDisplayMode.View, FormDisplayMode.Edit)
    End Sub

    Protected Overrides Sub OnInitializeFormViewMode(ByVal previousState As FormDisplayMode, ByVal currentState As FormDisplayMode)
        MyBase.OnInitializeFormViewMode(previousState, currentState)

        Dim allGroups As New MenuGroups
        allGroups.Load()

        ' Both trees are rebuilt from scratch, and tvSelected is refilled from _oRole's menu
        ' groups, so moves that were not saved are dropped.
        Me.tvMenu.Nodes.Clear()
        For Each availableGroup As MenuGroup In allGroups
            ' Each node key is the group or item number as a string. Image index 0 marks a group
            ' and 1 marks an item, and AddNode copies these indexes across.
            Dim parentNode As System.Windows.Forms.TreeNode = Me.tvMenu.Nodes.Add(availableGroup.SysMenuGroupNo.ToString, availableGroup.MenuText, 0, 0)
            For Each availableItem As MenuItem In availableGroup.MenuItems
                parentNode.Nodes.Add(availableItem.SysMenuGroupItemNo.ToString, availableItem.MenuText, 1, 1)
            Next
        Next

        Me.tvSelected.Nodes.Clear()
        Dim roleGroups As RoleMenuGroupViews = Me._oRole.MenuGroups
        For Each roleGroup As RoleMenuGroupView In roleGroups
            Dim parentNode As TreeNode = Me.tvSelected.Nodes.Add(roleGroup.SysMenuGroupNo.ToString, roleGroup.MenuText, 0, 0)
            Dim groupItems As RoleMenuGroupItemViews = roleGroup.MenuGroupItems
            For Each roleItem As RoleMenuGroupItemView In groupItems
                parentNode.Nodes.Add(roleItem.SysMenuGroupItemNo.ToString, roleItem.MenuText, 1, 1)
            Next
        Next

    End Sub

    ''' <summary>
    ''' Returns True when any group in tvSelected already has a child with this key. An item number
    ''' found under one group therefore also blocks adding it under another.
    ''' </summary>
    Private Function IsNodeExists(ByVal nodeName As String) As Boolean
        ' Searches the items under every group of tvSelected; group keys are not matched.
        For Each groupNode As TreeNode In Me.tvSelected.Nodes
            If groupNode.Nodes.ContainsKey(nodeName) Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Copies a tvMenu node into tvSelected and keeps the group-over-item shape. A group node has
    ''' no parent: it is copied with all its items when absent, or merged by adding only its missing
    ''' items when present. An item node goes under a copy of its group. For example, adding item 7
    ''' of group 2 when tvSelected lacks group 2 creates group 2 holding only item 7.
    ''' </summary>
    Private Sub AddNode(ByVal sourceNode As TreeNode)
        Dim tns As TreeNodeCollection = Me.tvSelected.Nodes
        Dim parentNode As TreeNode = Nothing

        If sourceNode.Parent Is Nothing Then
            If Not Me.tvSelected.Nodes.ContainsKey(sourceNode.Name) Then
                parentNode = Me.tvSelected.Nodes.Add(sourceNode.Name, sourceNode.Text, sourceNode.ImageIndex, sourceNode.SelectedImageIndex)
                For Each childNode As TreeNode In sourceNode.Nodes
                    parentNode.Nodes.Add(childNode.Name, childNode.Text, childNode.ImageIndex, childNode.SelectedImageIndex)
                Next
            Else
                parentNode = Me.tvSelected.Nodes(sourceNode.Name)
                For Each childNode As TreeNode In sourceNode.Nodes
                    If Not IsNodeExists(childNode.Name) Then
                        parentNode.Nodes.Add(childNode.Name, childNode.Text, childNode.ImageIndex, childNode.SelectedImageIndex)
                    End If
                Next
            End If
            parentNode.ExpandAll()
        Else
            Dim pe As TreeNode = sourceNode.Parent
            If Not Me.tvSelected.Nodes.ContainsKey(pe.Name) Then
                ' The group and the item are created together only when the item key is not found
                ' under any group.
                If Not IsNodeExists(sourceNode.Name) Then
                    parentNode = Me.tvSelected.Nodes.Add(pe.Name, pe.Text, pe.ImageIndex, pe.SelectedImageIndex)
                    parentNode.Nodes.Add(sourceNode.Name, sourceNode.Text, sourceNode.ImageIndex, sourceNode.SelectedImageIndex)
                End If
            Else
                parentNode = Me.tvSelected.Nodes(pe.Name)
                If Not IsNodeExists(sourceNode.Name) Then
                    parentNode.Nodes.Add(sourceNode.Name, sourceNode.Text, sourceNode.ImageIndex, sourceNode.SelectedImageIndex)
                End If
            End If
            parentNode.ExpandAll()
        End If
    End Sub

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        Me.Cursor = Cursors.WaitCursor
        Try
            Dim sourceNode As TreeNode = Me.tvMenu.SelectedNode
            ' Returning inside Try still runs Finally, so the cursor is restored.
            If sourceNode Is Nothing Then Return
            AddNode(sourceNode)
        Catch ex As Exception
            HandleError(ex)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub btnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        Me.Cursor = Cursors.WaitCursor
        Try
            Dim selectedNode As TreeNode = Me.tvSelected.SelectedNode
            If selectedNode Is Nothing Then Return
            Dim parentNode As TreeNode = selectedNode.Parent
            selectedNode.Remove()
            ' A group left with no items is removed along with its last item. A group node removed
            ' directly has no parent, so this check skips it.
            If Not parentNode Is Nothing AndAlso parentNode.Nodes.Count = 0 Then Me.tvSelected.Nodes.Remove(parentNode)
        Catch ex As Exception
            HandleError(ex)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub btnAddAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddAll.Click
        Me.Cursor = Cursors.WaitCursor
        Try
            ' Groups already in tvSelected take the merge path, so existing items are kept and
            ' only missing ones are added.
            For Each eNode As TreeNode In Me.tvMenu.Nodes
                AddNode(eNode)
            Next
        Catch ex As Exception
            HandleError(ex)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub btnRemoveAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveAll.Click
        Me.Cursor = Cursors.WaitCursor
        Try
            ' Clears only the on-screen selection. Stored rights change only when the user saves.
            Me.tvSelected.Nodes.Clear()
        Catch ex As Exception
            HandleError(ex)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Protected Overrides Sub OnSaveButton_Clicked(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Cursor = Cursors.WaitCursor
        Try
            Application.DataServer.BeginTransaction()

            Dim newGroups As New RoleMenuGroups
            Dim newGroupItems As New RoleMenuGroupItems

            Dim deleteMenuGroups As New RoleMenuGroups
            ' Deleting all of the role's menu rows first makes the save a full replace. Because
            ' the delete happens inside the transaction, a later failure rolls it back too.
            deleteMenuGroups.Delete(Me._oRole.SysRoleID)

            For Each parentNode As TreeNode In Me.tvSelected.Nodes
                Dim newGroup As RoleMenuGroup = newGroups.AddNew()
                newGroup.AddedBy = SecurityManager.LoginName
                newGroup.DateAdded = Date.Now
                ' The group number is parsed back from the node key, which was built from the
                ' number when the node was added.
                newGroup.SysMenuGroupNo = CInt(parentNode.Name)
                newGroup.SysRoleId = Me._oRole.SysRoleID
                newGroup.Update()
                For Each node As TreeNode In parentNode.Nodes
                    Dim newGroupItem As RoleMenuGroupItem = newGroupItems.AddNew()
                    newGroupItem.AddedBy = SecurityManager.LoginName
                    newGroupItem.DateAdded = Date.Now
                    newGroupItem.SysMenuGroupItemNo = CInt(node.Name)
                    ' Each item row also stores its group number, taken from the enclosing group
                    ' node, and the role id.
                    newGroupItem.SysMenuGroupNo = CInt(parentNode.Name)
                    newGroupItem.SysRoleId = Me._oRole.SysRoleID
                    newGroupItem.Update()
                Next
            Next

            Application.DataServer.Commit()

            ' The base save handler runs only after the commit succeeds.
            MyBase.OnSaveButton_Clicked(sender, e)
        Catch ex As Exception
            ' Any exception after BeginTransaction undoes the delete and every insert before the
            ' error is shown.
            Application.DataServer.Rollback()
            HandleError(ex)
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub


#End Region

End Class
