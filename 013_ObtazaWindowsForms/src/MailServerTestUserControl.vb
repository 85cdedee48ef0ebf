Imports Obtaza.Common.Logging

''' <summary>
''' Edits the settings of a mail server and sends a test message through it. The host form
''' handles btnClose.
''' </summary>
Public Class MailServerTestUserControl
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Nothing until InitializeControl runs; a test before then fails inside the Try and ends in
    ''' the error box.
    ''' </summary>
    Private _mailService As MailService
    Private _layout As New TableLayoutPanel
    Private _txtServiceName As New TextBox
    Private _txtServerName As New TextBox
    Private _txtPortNumber As New TextBox
    Private _chkSSLEnabled As New CheckBox
    Private _chkUseNetworkCredential As New CheckBox
    Private _txtDomainName As New TextBox
    Private _txtUserName As New TextBox
    Private _txtPassword As New TextBox
    Private _txtFromAddress As New TextBox
    Private _txtToAddress As New TextBox
    Private _txtCcAddress As New TextBox
    Private _txtSubject As New TextBox
    Private _txtBody As New TextBox
    Private _chkIsEnabled As New CheckBox
    Private WithEvents btnTest As New System.Windows.Forms.Button
    ''' <summary>
    ''' Friend and without WithEvents: the host form attaches its own Click handler, since this
    ''' control does nothing on close.
    ''' </summary>
    Friend btnClose As New System.Windows.Forms.Button

    Public Sub New()
        _layout.Dock = DockStyle.Fill
        ' AddRow adds a caption and then an editor, so each call fills one row of this two-column
        ' grid and the call order is the screen order. Captions get a fixed 120 pixels and editors
        ' the rest.
        _layout.ColumnCount = 2
        _layout.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 120))
        _layout.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100))
        _txtPassword.UseSystemPasswordChar = True
        _txtBody.Multiline = True
        _txtBody.Height = 80
        _chkSSLEnabled.Text = "Use SSL"
        _chkUseNetworkCredential.Text = "Log on with user name and password"
        _chkIsEnabled.Text = "Enabled"
        btnTest.Text = "&Send Test"
        btnClose.Text = "&Close"

        AddRow("Service name :", _txtServiceName)
        AddRow("Server name :", _txtServerName)
        AddRow("Port :", _txtPortNumber)
        ' The empty caption still takes the left cell, which keeps the check box in the editor
        ' column.
        AddRow(String.Empty, _chkSSLEnabled)
        AddRow(String.Empty, _chkUseNetworkCredential)
        AddRow("Domain :", _txtDomainName)
        AddRow("User name :", _txtUserName)
        AddRow("Password :", _txtPassword)
        AddRow("From :", _txtFromAddress)
        AddRow("To :", _txtToAddress)
        AddRow("Cc :", _txtCcAddress)
        AddRow("Subject :", _txtSubject)
        AddRow("Body :", _txtBody)
        AddRow(String.Empty, _chkIsEnabled)

        Dim buttons As New FlowLayoutPanel
        ' With right-to-left flow the first control added, Close, sits at the far right and Send
        ' Test lands to its left.
        buttons.FlowDirection = FlowDirection.RightToLeft
        buttons.Dock = DockStyle.Fill
        buttons.AutoSize = True
        buttons.Controls.Add(btnClose)
        buttons.Controls.Add(btnTest)
        AddRow(String.Empty, buttons)

        Me.Controls.Add(_layout)
    End Sub

    Private Sub AddRow(ByVal caption As String, ByVal ctrl As Control)
        Dim lbl As New Label
        lbl.Text = caption
        lbl.AutoSize = True
        lbl.Anchor = AnchorStyles.Left
        ctrl.Dock = DockStyle.Fill
        _layout.Controls.Add(lbl)
        _layout.Controls.Add(ctrl)
    End Sub

    ''' <summary>
    ''' Shows the settings of the mail service; edits go straight into it.
    ''' </summary>
    Public Sub InitializeControl(ByVal mailService As MailService)
        ' Calling this again with another service rebinds every control, because Bind clears the
        ' old bindings first.
        _mailService = mailService
        Bind(_txtServiceName, "Text", "ServiceName")
        Bind(_txtServerName, "Text", "ServerName")
        Bind(_txtPortNumber, "Text", "PortNumber")
        Bind(_chkSSLEnabled, "Checked", "SSLEnabled")
        Bind(_chkUseNetworkCredential, "Checked", "UseNetworkCredential")
        Bind(_txtDomainName, "Text", "DomainName")
        Bind(_txtUserName, "Text", "UserName")
        Bind(_txtPassword, "Text", "Password")
        Bind(_txtFromAddress, "Text", "FromAddress")
        ' Data member names are looked up by name when the binding is made, so each must match a
        ' MailService property exactly, as ToAddresss does.
        Bind(_txtToAddress, "Text", "ToAddresss")
        Bind(_txtCcAddress, "Text", "CcAddress")
        Bind(_txtSubject, "Text", "SubjectTemplate")
        Bind(_txtBody, "Text", "BodyTemplate")
        Bind(_chkIsEnabled, "Checked", "IsEnabled")
    End Sub

    Private Sub Bind(ByVal ctrl As Control, ByVal controlProperty As String, ByVal dataMember As String)
        ' Without the clear, a second Add for the same control property would throw.
        ctrl.DataBindings.Clear()
        ' Formatting converts the text to the property's type and back, as for the port. Each
        ' change is written to the service at once, so the test sends what is on screen with
        ' nothing saved or undone here.
        ctrl.DataBindings.Add(controlProperty, _mailService, dataMember, True, DataSourceUpdateMode.OnPropertyChanged)
    End Sub

    Private Sub btnTest_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnTest.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            ' The stored templates go out unchanged as the subject and body of the test message.
            _mailService.SendMail(_mailService.SubjectTemplate, _mailService.BodyTemplate)
            MyMessageBox.Show(String.Format("A test message was sent to {0}.", _mailService.ToAddresss))
        Catch ex As Exception
            ' Any failure, from a bad address to the server refusing, is shown only as its
            ' message; nothing is rethrown.
            MyMessageBox.ErrorBox(ex.Message)
        Finally
            ' In Finally so the wait cursor is cleared whether or not the send succeeded.
            Me.Cursor = Cursors.Default
        End Try
    End Sub

End Class
