''' <summary>
''' Shows the logins returned by SecurityManager and lets the operator force one out. Callers run
''' InitializeForm after construction to set up the base form and grid columns, then load the rows
''' into BindingSource1. Both handlers read the selected login from BindingSource1.Current. Changing
''' rows sets whether logout is allowed, and a confirmed logout calls LogOutUser and reloads.
''' </summary>
Public Class LoggedInUsersForm
    Inherits Obtaza.Windows.Forms.BaseForm

    Public Sub New()
        ' The grid license key is set before InitializeComponent builds the controls.
        Xceed.Grid.Licenser.LicenseKey = Obtaza.CodeBase.XceedLicencer.GridLicense
        InitializeComponent()

    End Sub

    Public Sub InitializeForm()
        MyBase.InitializeForm(True)
        InitializeGridControl()
        RefreshData()
    End Sub

    Private Sub RefreshData()
        Dim mgr As New SecurityManager
        Dim logins As SysLogins = mgr.GetLoggedInUsers()
        ' Reassigning DataSource swaps in a fresh list, so each call reloads every row.
        BindingSource1.DataSource = logins
    End Sub

    Private Sub InitializeGridControl()
        With Me.xgrid

            ' Hiding everything first leaves only these three columns visible.
            .HideAllColumns()

            .ShowColumn("LoginName", 0, "LoginName", 100)
            .ShowColumn("WorkStationName", 1, "Workstation Name", 200)
            .ShowColumn("DateLoggedIn", 2, "Logged In On", 100)

        End With
    End Sub

    Private Sub btnLogout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLogout.Click
        Try
            CursorBusy()

            ' Cancelling exits at once, and Finally still restores the cursor.
            If Obtaza.Windows.Forms.MyMessageBox.IsConfirmed("Are you sure you want to log out this account?") = False Then
                Exit Sub
            End If

            Dim login As SysLogin = CType(BindingSource1.Current, SysLogin)
            If login.LogOutUser() = True Then
                Me.btnLogout.Enabled = False
                Obtaza.Windows.Forms.MyMessageBox.Show("Account is now logged out")
            End If

            ' Reloads even when LogOutUser returns False.
            RefreshData()

        Catch ex As Exception
            HandleError(ex)
        Finally
            CursorDefault()
        End Try
    End Sub

    Private Sub xgrid_CurrentRowChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles xgrid.CurrentRowChanged
        Try
            CursorBusy()

            ' On a non-data row the button keeps its previous state.
            If xgrid.IsCurrentRowDataRow() = False Then
                Exit Sub
            End If

            Dim login As SysLogin = CType(BindingSource1.Current, SysLogin)

            ' Built-in accounts and the current user's own login can't be logged out.
            If login.BuiltIn = True Then
                Me.btnLogout.Enabled = False
            Else
                If login.LoginName = My.User.Name Then
                    Me.btnLogout.Enabled = False
                Else
                    Me.btnLogout.Enabled = True
                End If
            End If


        Catch ex As Exception
            HandleError(ex)
        Finally
            CursorDefault()
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
End Class
