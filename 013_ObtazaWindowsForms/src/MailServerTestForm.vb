' Dialog that hosts a mail server test control, passes it a mail service, and turns that control's
' close button into an OK or Cancel result based on the user's answer.
Imports Obtaza.Common.Logging

Public Class MailServerTestForm

#Region " Member Variables "

    Dim _mailService As MailService

#End Region

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Public Sub InitializeForm(ByVal mailService As MailService)
        _mailService = mailService
        MailServerTestUserControl1.InitializeControl(mailService)
        AddHandler MailServerTestUserControl1.btnClose.Click, AddressOf Me.btnClose_Clicked
    End Sub

    Private Sub btnClose_Clicked(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Setting DialogResult closes a modally shown form, so either answer ends the dialog, and
        ' OK means keep the settings.
        If MyMessageBox.IsConfirmed("Would you like to keep this settings?") Then
            Me.DialogResult = DialogResult.OK
        Else
            Me.DialogResult = DialogResult.Cancel
        End If
    End Sub
End Class
