' Dialog that sets a new password for one login. InitializeForm must be called first: it stores
' the login id and caps both boxes at 10 characters. OK rejects an empty password or a mismatched
' confirmation, then loads that login, changes its password and closes with DialogResult OK.
' Cancel closes with DialogResult Cancel.
Option Explicit On
Option Strict On
Imports Obtaza.Windows.Forms

Public Class ChangePasswordForm

    Private _loginId As Integer

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()


    End Sub

    Public Sub InitializeForm(ByVal loginId As Integer)

        _loginId = loginId

        NewPasswordTextBox.MaxLength = 10
        ConfirmTextBox.MaxLength = 10

    End Sub

    Private Sub CancelBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelBtn.Click
        DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub OkButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkButton.Click

        If String.IsNullOrEmpty(NewPasswordTextBox.Text) Then
            MyMessageBox.ErrorBox("Password is invalid")
            Exit Sub
        End If

        If NewPasswordTextBox.Text <> ConfirmTextBox.Text Then
            MyMessageBox.Show("Passwords do not match")
            Exit Sub
        End If

        Dim loginObject As New SysLogins
        loginObject.Load(_loginId)

        ' Assumes the load returned at least one row; the first row is the login for _loginId.
        loginObject(0).ChangePassword(NewPasswordTextBox.Text)

        DialogResult = DialogResult.OK
        Me.Close()
    End Sub
End Class
