' Shows system users in a read-only grid sorted by username, and opens a modal edit form to view
' one or add one. InitializeControl must be called first: it sets up the grid's columns and
' double-click wiring, then loads the data. Double-clicking a row goes through the view button's
' click handler. After either dialog closes without being cancelled, the list reloads.
Imports Obtaza.Data.Core

Public Class UserListControl

    Public Sub InitializeControl()
        Me.InitializeGridControl()
        ' The columns are set up before binding so that only the four name columns are shown.
        Me.RefreshData()
    End Sub

    Private Sub InitializeGridControl()
        Me.xgrid.ReadOnly = True

        Me.xgrid.ApplyVisualStyleSheet3()
        Me.xgrid.HideAllColumns()
        Me.xgrid.ShowColumn("Username", 0, "Username", 100)
        Me.xgrid.ShowColumn("FirstName", 1, "FirstName", 120)
        Me.xgrid.ShowColumn("MiddleName", 2, "MiddleName", 120)
        Me.xgrid.ShowColumn("LastName", 3, "LastName", 120)

        ' Double-click reuses the view button path, so both actions behave the same way.
        AddHandler xgrid.MouseDoubleClick, AddressOf xgrid_MouseDoubleClick
    End Sub

    Private Sub xgrid_MouseDoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Cursor = Cursors.WaitCursor
        Try
            Me.btnView.PerformClick()
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

#Region "Grid Manipulation Method"
    Private Sub RefreshData()
        Dim c As New SysUsers
        ' Builds the sort expression "Username Asc", which must be set before Load.
        c.OrderBy = String.Format("{0} Asc", "Username")
        c.Load()
        Me.xgrid.DataSource = c
    End Sub
#End Region

    Private Sub btnView_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnView.Click
        Try
            ' Proceeds only when the selected row is a data row.
            If Me.xgrid.IsSelectedRowDataRow Then
                Dim ct As ManageUserForm
                Dim dataRow As Xceed.Grid.DataRow = CType(Me.xgrid.CurrentRow, Xceed.Grid.DataRow)

                ct = New ManageUserForm
                ' The user id is read from the current row's SysUserId cell, which is not among
                ' the shown columns.
                ct.InitializeForm(CInt(Me.xgrid.GetCellValue("SysUserId")))
                ct.ShowDialog()

                If Not ct.DialogCancelled Then
                    Me.RefreshData()
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            ' Resets the wait cursor that the double-click handler set.
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        Me.Cursor = Cursors.WaitCursor
        Try
            Dim ct As ManageUserForm
            ct = New ManageUserForm
            ' This no-argument overload is for a new user, unlike the id overload used when
            ' viewing.
            ct.InitializeForm()
            ct.ShowDialog()
            If Not ct.DialogCancelled Then
                Me.RefreshData()
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub
End Class
