Imports System.Configuration
Imports System.Data.SqlClient
Imports System.IO
Imports Obtaza.Common.Logging
Imports Obtaza.Data.Core
Imports Obtaza.Security

''' <summary>
''' A button for each dialog of Obtaza.Security and Obtaza.Windows.Forms, each opened and
''' initialised the way its own code expects, on the security database named in App.config.
''' </summary>
Public Class MainForm
    Inherits Form

    ''' <summary>
    ''' Holds the buttons and labelled id boxes in the order AddButton and AddLabel are called,
    ''' filling the form above the status label.
    ''' </summary>
    Private _buttons As New FlowLayoutPanel
    ''' <summary>
    ''' Read by Manage user and Change password, which pass CInt of its Value to InitializeForm; the
    ''' constructor's range of 1 to 100000 keeps that id between those bounds.
    ''' </summary>
    Private _userId As New NumericUpDown
    Private _roleId As New NumericUpDown
    ''' <summary>
    ''' Shows the connection string after Connect, and the outcome of the dialogs that report back
    ''' on OK.
    ''' </summary>
    Private _status As New Label

    Public Sub New()
        Text = "Obtaza Security example"
        ClientSize = New Size(560, 330)
        _buttons.Dock = DockStyle.Fill
        _buttons.Padding = New Padding(8)
        _status.Dock = DockStyle.Bottom
        _status.Height = 24
        _userId.Minimum = 1
        _userId.Maximum = 100000
        _roleId.Minimum = 1
        _roleId.Maximum = 100000
        ' Menu rights opens role 2 until the box is changed; the user id box starts at its Minimum
        ' of 1.
        _roleId.Value = 2

        ' The panel lays out controls in the order they are added, so each AddLabel puts its id
        ' box just before the buttons that read it.
        AddButton("Connect to the security database", AddressOf Connect)
        AddButton("Users (UserListControl)", AddressOf UsersClicked)
        ' Add user and Manage user share ShowManageUser: False opens an empty dialog, True loads
        ' the user whose id is in the box.
        AddButton("Add user", Sub() ShowManageUser(False))
        AddLabel("User id:", _userId)
        AddButton("Manage user", Sub() ShowManageUser(True))
        AddButton("Change password", AddressOf ChangePasswordClicked)
        AddButton("Logged-in users", AddressOf LoggedInUsersClicked)
        AddLabel("Role id:", _roleId)
        AddButton("Menu rights", AddressOf MenuRightsClicked)
        AddButton("System info", AddressOf SystemInfoClicked)
        AddButton("Query builder (users)", AddressOf QueryBuilderClicked)
        AddButton("Data viewer (users)", AddressOf DataViewerClicked)
        AddButton("Address input", AddressOf AddressInputClicked)
        AddButton("Log files", AddressOf LogFilesClicked)
        AddButton("Mail server test", AddressOf MailServerTestClicked)

        ' The status label is added after the panel, so docking lays it out first at the bottom
        ' and the Fill panel takes the space left.
        Controls.Add(_buttons)
        Controls.Add(_status)
    End Sub

#Region " Layout "

    Private Sub AddButton(ByVal caption As String, ByVal action As Action)
        Dim button As New System.Windows.Forms.Button
        button.Text = caption
        button.Size = New Size(170, 36)
        ' The click goes through Run, so an exception from any button's action ends in a message
        ' box and the form stays usable.
        AddHandler button.Click, Sub(sender As Object, e As EventArgs) Run(action)
        _buttons.Controls.Add(button)
    End Sub

    Private Sub AddLabel(ByVal caption As String, ByVal input As Control)
        Dim label As New Label
        label.Text = caption
        label.AutoSize = True
        label.Margin = New Padding(3, 10, 0, 0)
        ' The box's top margin of 8 against the label's 10 lines the label text up with the box
        ' within the flow row.
        input.Width = 60
        input.Margin = New Padding(3, 8, 3, 3)
        _buttons.Controls.Add(label)
        _buttons.Controls.Add(input)
    End Sub

    ''' <summary>
    ''' Runs a button's action on the database, showing any error.
    ''' </summary>
    Private Sub Run(ByVal action As Action)
        Try
            action()
        Catch ex As Exception
            ' ex.ToString gives the type, message and stack trace, not just the message.
            MessageBox.Show(Me, ex.ToString(), Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region

#Region " Buttons "

    Protected Overrides Sub OnShown(ByVal e As EventArgs)
        MyBase.OnShown(e)
        ' Connecting once the window is shown lets a failed connection show its error over the
        ' form; the Connect button can then retry.
        Run(AddressOf Connect)
    End Sub

    ''' <summary>
    ''' Sets Application.DataServer, which both libraries share, to the database of App.config;
    ''' the errors the forms meet are written to its SysEventEntry table.
    ''' </summary>
    Private Sub Connect()
        Dim server As New ServerConnection
        ' If App.config has no ObtazaSecurity entry, the lookup returns Nothing and reading
        ' ConnectionString throws, which Run shows.
        server.ConnectionString = ConfigurationManager.ConnectionStrings("ObtazaSecurity").ConnectionString
        server.Open()
        ' Both settings take the same opened connection, so the library's data objects and the
        ' event entries written by forms share it.
        Obtaza.Security.Application.DataServer = server
        Obtaza.Diagnostics.EventManager.DataServer = server
        _status.Text = "Connected: " & server.ConnectionString
    End Sub

    Private Sub UsersClicked()
        Using host As New Form
            host.Text = "Users"
            host.ClientSize = New Size(640, 400)
            Dim list As New UserListControl
            list.Dock = DockStyle.Fill
            host.Controls.Add(list)
            ' InitializeControl runs after the control is placed on the host and before
            ' ShowDialog; the Using disposes the host and the list with it.
            list.InitializeControl()
            host.ShowDialog(Me)
        End Using
    End Sub

    Private Sub ShowManageUser(ByVal existingUser As Boolean)
        Using dialog As New ManageUserForm
            If existingUser Then
                dialog.InitializeForm(CInt(_userId.Value))
            Else
                dialog.InitializeForm()
            End If
            dialog.ShowDialog(Me)
        End Using
    End Sub

    Private Sub ChangePasswordClicked()
        Using dialog As New ChangePasswordForm
            dialog.InitializeForm(CInt(_userId.Value))
            ' The status changes only on OK; a cancelled dialog leaves it as it was.
            If dialog.ShowDialog(Me) = DialogResult.OK Then _status.Text = "Password changed"
        End Using
    End Sub

    Private Sub LoggedInUsersClicked()
        Using dialog As New LoggedInUsersForm
            dialog.InitializeForm()
            dialog.ShowDialog(Me)
        End Using
    End Sub

    Private Sub MenuRightsClicked()
        Using dialog As New ManageMenuForm
            dialog.InitializeForm(CInt(_roleId.Value))
            dialog.ShowDialog(Me)
        End Using
    End Sub

    Private Sub SystemInfoClicked()
        ' Unlike the other dialogs, this one is shown without an InitializeForm call.
        Using dialog As New SystemInfoForm
            dialog.ShowDialog(Me)
        End Using
    End Sub

    ''' <summary>
    ''' Filters the users table with the query builder and shows the rows found in the data viewer.
    ''' </summary>
    Private Sub QueryBuilderClicked()
        ' Each QueryField gets a column name, a caption and a value type; the test shows the
        ' builder building its WHERE text from these column names.
        Dim fields As New QueryFieldsCollection
        fields.Add(New QueryField("Username", "User name", GetType(String)))
        fields.Add(New QueryField("FirstName", "First name", GetType(String)))
        fields.Add(New QueryField("LastName", "Last name", GetType(String)))
        Dim manager As New QueryField("ManagerId", "Manager", GetType(Integer))
        ' The query must return ItemText and ItemKey columns: the text fills the value list and
        ' the key goes into the clause.
        manager.ValueItemSql = "SELECT DisplayName AS ItemText, SysUserId AS ItemKey FROM SysUser ORDER BY DisplayName"
        fields.Add(manager)
        fields.Add(New QueryField("DateCreated", "Date created", GetType(DateTime)))

        Using dialog As New Obtaza.Windows.Forms.QueryBuilder
            dialog.QueryFields = fields
            dialog.InitializeForm()
            ' On cancel no query is run and no viewer opens.
            If dialog.ShowDialog(Me) <> DialogResult.OK Then Return
            Dim server As ServerConnection = Obtaza.Security.Application.DataServer
            Dim rows As New DataTable("SysUser")
            ' The clauses follow the table name, so a WhereClause such as WHERE (Username =
            ' 'admin') narrows the rows; with both clauses empty, all rows come back. The command
            ' runs on the active connection and transaction.
            Using adapter As New SqlDataAdapter(New SqlCommand(String.Format("SELECT * FROM [SysUser] {0} {1}", dialog.WhereClause, dialog.OrderClause), server.ActiveConnection, server.ActiveTransaction))
                adapter.Fill(rows)
            End Using
            ShowDataViewer(rows)
        End Using
    End Sub

    Private Sub DataViewerClicked()
        Dim users As New SysUsers
        users.Load()
        ' ShowDataViewer takes Object, so this collection and the DataTable from the query builder
        ' both go to the same InitializeForm.
        ShowDataViewer(users)
    End Sub

    Private Sub ShowDataViewer(ByVal rows As Object)
        Using viewer As New Obtaza.Windows.Forms.DataViewerForm
            viewer.InitializeForm(rows)
            viewer.ShowDialog(Me)
        End Using
    End Sub

    Private Sub AddressInputClicked()
        Using dialog As New Obtaza.Windows.Forms.AddressInputForm
            dialog.InitializeForm()
            ' FormMode is set after InitializeForm, the same order the AddressInputForm test uses.
            dialog.FormMode = Obtaza.Windows.Forms.FormDisplayMode.Add
            If dialog.ShowDialog(Me) = DialogResult.OK Then
                ' String.Join keeps empty fields, so a blank second and third line give two commas
                ' in a row, as in A, , , B, C.
                _status.Text = String.Join(", ", New String() {dialog.AddressLine1, dialog.AddressLine2, dialog.AddressLine3, dialog.AddressLine4, dialog.County})
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Browses the example's own log folder, where one entry is written first so that it has a file.
    ''' </summary>
    Private Sub LogFilesClicked()
        Dim logFolder As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Logs")
        ' CreateDirectory does nothing when the folder exists, so repeated clicks are harmless.
        Directory.CreateDirectory(logFolder)
        Dim log As New Obtaza.Diagnostics.XmlLogWriter(Path.Combine(logFolder, "ObtazaSecurityExample.xml"))
        ' Writing an entry first gives the explorer at least one file to list on the first run.
        log.WriteEntry("Log files opened from the example", EventLogEntryType.Information)
        Using dialog As New Obtaza.Windows.Forms.LogFileExplorerForm
            dialog.InitializeForm(logFolder)
            dialog.ShowDialog(Me)
        End Using
    End Sub

    ''' <summary>
    ''' Tests the first mail server of the AvMailService table, or a new one for the SMTP server of
    ''' App.config; kept settings are saved.
    ''' </summary>
    Private Sub MailServerTestClicked()
        Dim services As New Obtaza.Windows.Forms.PersistentAvMailServiceCollection(Of MailService)(Obtaza.Security.Application.DataServer)
        ' Loads the AvMailService rows through the shared DataServer; Connect must have run first.
        services.Load()
        Dim service As MailService
        If services.Count > 0 Then
            ' When rows exist, the first one loaded is tested and the App.config settings are not
            ' used.
            service = services(0)
        Else
            ' AddNew creates the service in memory only; nothing is written until Update below.
            service = services.AddNew()
            service.ServiceName = "Example"
            service.ServerName = ConfigurationManager.AppSettings("SmtpServer")
            service.PortNumber = CInt(ConfigurationManager.AppSettings("SmtpPort"))
            service.FromAddress = "example@localhost"
            service.ToAddresss = "admin@localhost"
            service.CcAddress = String.Empty
            service.SubjectTemplate = "Mail server test"
            service.BodyTemplate = "A test message from the Obtaza Security example."
            service.IsEnabled = True
        End If
        Using dialog As New Obtaza.Windows.Forms.MailServerTestForm
            dialog.InitializeForm(service)
            ' Only OK saves, so a service added above but cancelled is dropped with the
            ' collection.
            If dialog.ShowDialog(Me) = DialogResult.OK Then service.Update()
        End Using
    End Sub

#End Region

End Class
