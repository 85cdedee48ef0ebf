#Region " Namespaces "

Imports Obtaza.Data.Core
Imports Obtaza.Diagnostics
Imports Obtaza.CodeBase
Imports System.Text

#End Region

''' <summary>
''' Represents base functionality for all WindowsForms used in the application. 
''' </summary>
''' <remarks> </remarks>
Partial Public Class BaseForm


#Region " Error handling related methods "

    Private _enableEventEntryForException As Boolean = True
    Private _enableScreenCaptureForException As Boolean = True

    ''' <summary>
    ''' Gets or sets whether an event entry is to be logged.
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property EnableEventEntryForException() As Boolean
        Get
            Return _enableEventEntryForException
        End Get
        Set(ByVal value As Boolean)
            _enableEventEntryForException = value

            ' Turning event entries on also turns screen capture back on, but turning them off
            ' leaves the screen capture flag as it was.
            If value Then EnableScreenCaptureForEventEntry = True
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets whether to capture the current screen image when creating an event entry.
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property EnableScreenCaptureForEventEntry() As Boolean
        Get
            Return _enableScreenCaptureForException
        End Get
        Set(ByVal value As Boolean)
            ' Setting this alone never changes EnableEventEntryForException.
            _enableScreenCaptureForException = value
        End Set
    End Property

    ''' <summary>
    ''' Provides a mechanism to convert valid application exceptions
    ''' into user friendly messages.
    ''' </summary>
    ''' <param name="ex">The exception to be presented to the user.</param>
    ''' <remarks></remarks>
    Protected Sub HandleError(ByVal ex As Exception)
        Try
            ' The type checks below compare exact types, so a subclass of either exception
            ' keeps its own Message unchanged.
            Dim errMsg As String = ex.Message

            'If the exception is a validation exception, then compose an friendly
            'error message
            If ex.GetType Is GetType(AvValidationException) Then
                Dim vex As AvValidationException = DirectCast(ex, AvValidationException)
                Dim errBuilder As New StringBuilder

                errBuilder.AppendLine("Following exceptions occured while trying to save changes.")
                ' Each listed exception gets its own line under the heading, so two entries
                ' give a three-line message.
                For Each AvEx As AvException In vex.ExceptionList
                    errBuilder.AppendFormat("{0}", AvEx.Message)
                    errBuilder.AppendLine()
                Next

                errMsg = errBuilder.ToString()

            ElseIf ex.GetType Is GetType(System.Data.SqlClient.SqlException) Then  ' handle sql exception
                ' The SQL error is wrapped so that the constraint violation type supplies the
                ' text shown to the user.
                Dim sqlEx As New AvConstraintViolationException(ex)

                errMsg = sqlEx.Message
            End If

            'Create an entry in the event log
            If EnableEventEntryForException = True Then CreateEventEntry(ex)

            ' Display execption dialog
            MyMessageBox.ErrorBox(errMsg)

        Catch ex2 As Exception
            ' If building the message or logging fails, the user sees that failure's message
            ' instead of the original one.
            MyMessageBox.ErrorBox(ex2.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Displays the specified error message within a message box dialog.
    ''' </summary>
    ''' <param name="errorMessage"></param>
    ''' <remarks></remarks>
    Protected Sub ErrorMessageBox(ByVal errorMessage As String)
        Try
            MyMessageBox.ErrorBox(errorMessage)
        Catch ex As Exception
            MyMessageBox.ErrorBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Creates an in-memory representation of an event entry.
    ''' </summary>
    ''' <remarks>
    ''' Method is designed to allow managed resources to override this 
    ''' method adding or deleting values as required e.g.: information
    ''' regarding the next followup call for a lead, or renewal date
    ''' for a medical plan.
    ''' Method is called within a try catch block to handle any
    ''' exceptions.
    ''' </remarks>
    Protected Overridable Sub OnCreateEventEntry(ByVal entryInfo As SysEventEntry)
        Try
            ' The entry is persisted only here, so an override that does not call the base
            ' leaves it unsaved. Any failure is passed on to the caller.
            CType(entryInfo, PersistentSysEventEntry).Update()
        Catch ex As Exception
            ' if event entry cannot be logged, let the caller fall back to the system event log
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Creates an event entry to the application log that helps track the context of exception thrown. 
    ''' </summary>
    ''' <param name="ex1"></param>
    ''' <remarks>
    ''' </remarks>
    Private Sub CreateEventEntry(ByVal ex1 As Exception)
        Try
            'Create event to track further processing In order To track the event
            Dim entry As SysEventEntry = EventManager.NewEvent
            With CType(entry, PersistentSysEventEntry)
                ' If ex1 carries no stack trace this line throws, and the fallback below
                ' writes to the Windows event log instead.
                .TechnicalInfo = ex1.StackTrace.ToString
                .ComputerName = My.Computer.Name
                .Description = ex1.Message
                .EventDate = Date.Now
                .EventType = EventEntryType.Error
                .ProcessName = ex1.Source
                .Source = ex1.Source
                If EnableScreenCaptureForEventEntry Then .ScreenState = MyDrawing.GetCurrentScreenAsByte()
                .UserName = My.User.Name
                ' Called after every field is filled, so overrides can read or replace any of
                ' them before the entry is saved.
                OnCreateEventEntry(entry)
            End With
        Catch ex2 As Exception
            ' attempt to write new entry into NT log
            Try
                ' A blank product name falls back to the assembly name as the event log
                ' source. Writing under an unregistered source needs rights to create it, and
                ' the inner catch ignores that failure.
                If My.Application.Info.ProductName.Trim() = String.Empty Then
                    EventLog.WriteEntry(My.Application.Info.AssemblyName, ex2.Message)
                Else
                    EventLog.WriteEntry(My.Application.Info.ProductName, ex2.Message)
                End If

            Catch ex3 As Exception

            End Try

        End Try
    End Sub

#End Region

#Region " Application events related methods and event handlers "

    Public Overloads ReadOnly Property DialogCancelled() As Boolean
        Get
            ' Only Cancel counts, so a form closed any other way reports False.
            If Me.DialogResult = System.Windows.Forms.DialogResult.Cancel Then Return True
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Handle control form appearance when window is activated by making
    ''' it appear in the center of the screen.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>
    ''' </remarks>
    Private Sub BaseForm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    End Sub

    ''' <summary>
    ''' Ensures that the form cannot be closed if the isDirty data flag is set
    ''' and the user has not confirmed the operation.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub BaseForm_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        'Is the data dirty 
        If Me.IsDirty AndAlso MessageBox.Show("Are you sure you wish to cancel and lose all your changes?", My.Application.Info.ProductName, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = System.Windows.Forms.DialogResult.No Then e.Cancel = True
    End Sub

    ''' <summary>
    ''' Ensures that base form has escape key handling methodology programmed.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub BaseForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Escape goes through Close, so the unsaved-changes prompt in FormClosing still
        ' applies. The form sees this key only when KeyPreview is set or no child control has
        ' focus.
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

    ''' <summary>
    ''' Hooks up the control panel buttons and centers the form.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub BaseForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Wiring happens here and again on every FormMode change; InitControlPanelButtons
        ' removes the handler before adding it so that it is not attached twice.
        InitControlPanelButtons()
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    End Sub

#End Region

#Region " Formatting defaults "

    ''' <summary>
    ''' Initializes formatting options for the form.
    ''' </summary>
    ''' <param name="dialogWindow"></param>
    ''' <remarks></remarks>
    Protected Sub InitializeForm(ByVal dialogWindow As Boolean)

        'set defaults
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ShowInTaskbar = False

        ' set default backcolor
        Dim colorVal As String = String.Empty
        Try
            ' A missing ThemeColor key leaves colorVal empty, and the form keeps its designer
            ' colour.
            colorVal = Obtaza.CodeBase.MyConfigFile.AppSettings.GetValue("ThemeColor")
        Catch ex As AvAppsettingsKeyNotFoundException
        End Try

        Try
            ' Any failure here, including a colour the form rejects, leaves the existing back
            ' colour in place.
            Me.BackColor = System.Drawing.Color.FromName(colorVal)
        Catch ex As Exception

        End Try

        ' Dialogs get a fixed border with no minimize or maximize; maintenance windows stay
        ' resizable.
        If dialogWindow = True Then
            'used for dialog windows
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
            Me.MinimizeBox = False
            Me.MaximizeBox = False
        Else
            'used for maintenance windows
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
            Me.MinimizeBox = True
            Me.MaximizeBox = True
        End If

    End Sub


#End Region

#Region " Form state management methods "

    ''' <summary>
    ''' Starting in View means a SaveCancelClose panel hides Save and Cancel until the mode
    ''' changes.
    ''' </summary>
    Private _formMode As FormDisplayMode = FormDisplayMode.View
    ''' <summary>
    ''' Drives the close confirmation in FormClosing and whether the Close button takes the
    ''' cancel path.
    ''' </summary>
    Protected IsDirty As Boolean

    ''' <summary>
    ''' Gets or Sets the form state.
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Protected Property FormMode() As FormDisplayMode
        Get
            Return _formMode
        End Get
        Set(ByVal value As FormDisplayMode)
            ' Only the view-mode hook receives the previous state.
            Dim previousFormState As FormDisplayMode = _formMode

            'Set the local property up
            _formMode = value

            'put screens into the appropriate state
            If value = FormDisplayMode.Add Then
                ' _formMode already holds the new value when the hook runs, and the panel
                ' buttons refresh after it returns.
                OnInitializeFormAddMode()

            ElseIf value = FormDisplayMode.Edit Then
                OnInitializeFormEditMode()

            Else
                OnInitializeFormViewMode(previousFormState, value)

            End If


            'refresh the control panel buttons
            InitControlPanelButtons()

        End Set
    End Property

    Protected Sub CreateApplicationMenu(ByVal mainMenuStrip As MenuStrip, ByVal userId As Integer)


    End Sub

    ''' <summary>
    ''' Initializes the view mode form.
    ''' </summary>
    ''' <param name="previousState"></param>
    ''' <param name="currentState"></param>
    ''' <remarks>
    ''' Override this method to implement form specific
    ''' functionality during the form view state.
    ''' </remarks>
    Protected Overridable Sub OnInitializeFormViewMode(ByVal previousState As FormDisplayMode, _
    ByVal currentState As FormDisplayMode)

    End Sub

    ''' <summary>
    ''' Initializes the edit mode form.
    ''' </summary>
    ''' <remarks>
    ''' Override this method to implement form specific
    ''' functionality during the form edit state.
    ''' </remarks>
    Protected Overridable Sub OnInitializeFormEditMode()
        Me._formMode = FormDisplayMode.Edit
        ' Entering edit counts as a pending change, so closing asks for confirmation even if
        ' no field was touched. An override that skips the base leaves IsDirty unchanged.
        Me.IsDirty = True
    End Sub

    ''' <summary>
    ''' Initializes the add mode form.
    ''' </summary>
    ''' <remarks>
    ''' Override this method to implement form specific
    ''' functionality during the form add state.
    ''' </remarks>
    Protected Overridable Sub OnInitializeFormAddMode()
        Me._formMode = FormDisplayMode.Add
        ' As with edit, add mode is treated as unsaved from the start.
        Me.IsDirty = True
    End Sub

    ''' <summary>
    ''' Displays the wait cursor.
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub CursorBusy()
        Me.Cursor = Cursors.WaitCursor
    End Sub

    ''' <summary>
    ''' Restores the default cursor.
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub CursorDefault()
        Me.Cursor = Cursors.Default
    End Sub

#End Region

#Region " Form validation methods "

    ''' <summary>
    '''  Indicates whether the form is in a valid data state or not.
    ''' </summary>
    ''' <remarks></remarks>
    Private _entryValid As Boolean = True

    ''' <summary>
    ''' Checks whether the form state is valid.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>
    ''' </remarks>
    Protected Function ValidateForm() As Boolean
        ' Removes the error icons from the previous pass before checking again.
        Me.BaseFormErrorProvider.Clear()
        ' ValidateBlankEntry only ever sets this flag to False, so it must be reset before
        ' every pass.
        _entryValid = True
        If ValidateBlankEntry(Me.Controls) = False Then
            ' Display message to user and log event entry
            OnAlertValidationFailedMessage()
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Checks only the given collection, such as one panel's controls, but still clears error
    ''' icons across the whole form.
    ''' </summary>
    Protected Function ValidateForm(ByVal control As Control.ControlCollection) As Boolean
        Me.BaseFormErrorProvider.Clear()
        _entryValid = True
        If ValidateBlankEntry(control) = False Then
            ' Display message to user and log event entry
            OnAlertValidationFailedMessage()
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Displays standard validation failed message to the user on the form.
    ''' </summary>
    ''' <remarks>
    ''' Does not create an event log entry.
    ''' </remarks>
    Protected Overridable Sub OnAlertValidationFailedMessage()
        ' Chr(13) + Chr(10) puts the second sentence on a new line.
        MyMessageBox.ErrorBox(String.Format("Validation failed due to data input error. Some of the mandatory fields were left blank.{0}Please provide a valid value and try again.", Chr(13) + Chr(10)))
    End Sub

    ''' <summary>
    ''' Recursive method that validates data on all textboxes to ensure that they are
    ''' not left blank.
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Private Function ValidateBlankEntry(ByVal container As Control.ControlCollection) As Boolean
        ' The nested call's return value is ignored; a failure deep in the tree reaches the
        ' top only through the shared _entryValid field.
        For Each ctrl As Control In container
            ' A control with children is never checked itself. Only controls of exactly
            ' TextBox type are checked, and only when visible; text made of whitespace alone
            ' counts as blank.
            If ctrl.HasChildren Then
                ValidateBlankEntry(ctrl.Controls)

            ElseIf ctrl.GetType() Is GetType(System.Windows.Forms.TextBox) AndAlso String.IsNullOrEmpty(ctrl.Text.Trim) = True And ctrl.Visible = True Then

                'let resource know of invalid control
                Dim invalidControlArgs As New InvalidControlEventArgs(ctrl)
                ' Lets a derived form set Ignore to exempt optional fields.
                ProcessInvalidControl(Me, invalidControlArgs)

                'mark the control as invalid
                If invalidControlArgs.Ignore = False Then
                    SetErrorForInvalidControl(ctrl, Me.BaseFormErrorProvider)
                    ' Every blank field is marked, not just the first, so the user sees all of
                    ' them at once.
                    _entryValid = False
                End If

            End If

        Next
        Return _entryValid
    End Function

    ''' <summary>
    ''' By default nothing is ignored, so every visible blank TextBox fails.
    ''' </summary>
    Protected Overridable Sub ProcessInvalidControl(ByVal sender As Object, ByVal e As InvalidControlEventArgs)
    End Sub

    ''' <summary>
    ''' Sets error information for the control.
    ''' </summary>
    ''' <param name="control"></param>
    ''' <remarks></remarks>
    Protected Overridable Sub SetErrorForInvalidControl(ByVal control As Control, ByVal errorProvider As ErrorProvider)
        errorProvider.SetError(control, "This field does not allow blank entry")
    End Sub

#End Region

#Region " Application exit handling event hooks "

    ''' <summary>
    ''' Requests confirmation for 
    ''' closing the application form.
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Protected Function ConfirmApplicationExit() As Boolean
        ' Returns False when the user declines, since the function then ends without an
        ' explicit return.
        If MyMessageBox.IsConfirmed(My.Resources.AppExitConfirmationMessage) Then
            Return True
        End If
    End Function

#End Region

#Region " Control panel interaction handlers "

    ''' <summary>
    ''' Gets a reference to the control panel button and hooks it to the
    ''' appropriate event handler.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitControlPanelButtons()
        ' Only the form's top-level controls are searched, and the first ButtonPanel found is
        ' used. A panel inside another container is not found, and nothing is wired.
        Dim panel As ButtonPanel = Nothing

        For Each container As Control In Me.Controls

            If container.GetType Is GetType(ButtonPanel) Then
                panel = CType(container, ButtonPanel)
                Exit For

            End If

        Next

        If panel Is Nothing Then Exit Sub

        For Each ctrl As Control In panel.Controls
            If ctrl.GetType Is GetType(Button) Then
                Dim panelButton As Button = CType(ctrl, Button)
                ' Removing before adding keeps one handler per button across repeated calls.
                RemoveHandler panelButton.Click, AddressOf OnControlPanelButton_Clicked
                AddHandler panelButton.Click, AddressOf OnControlPanelButton_Clicked

                ' Visibility changes only for the SaveCancelClose layout. View hides Save and
                ' Cancel; Add and Edit show every button. Other layouts keep their designer
                ' visibility.
                If panel.LayoutType = ButtonPanelLayoutType.SaveCancelClose Then
                    If Me.FormMode = FormDisplayMode.View Then
                        If panelButton.Type = ButtonType.Cancel Then
                            panelButton.Visible = False
                        End If

                        If panelButton.Type = ButtonType.Save Then
                            panelButton.Visible = False
                        End If

                    Else
                        panelButton.Visible = True

                    End If
                End If
            End If
        Next


    End Sub

    ''' <summary>
    ''' Handles clicking on the control panel button handler
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub OnControlPanelButton_Clicked(ByVal sender As Object, ByVal e As EventArgs)
        Dim cpButton As Button = CType(sender, Button)

        Try
            CursorBusy()
            ' A button of any other type does nothing, but the Finally block still restores
            ' the cursor, even after an Exit Sub.
            If cpButton.Type = ButtonType.Save Then
                OnSaveButton_Clicked(cpButton, e)
                Exit Sub

            ElseIf cpButton.Type = ButtonType.Cancel Then
                OnCancelButton_Clicked(cpButton, e)
                Exit Sub

            ElseIf cpButton.Type = ButtonType.Close Then
                CloseButtonClicked(cpButton, e)
                Exit Sub

            ElseIf cpButton.Type = ButtonType.Ok Then
                OnOkButton_Clicked(cpButton, e)
                Exit Sub

            End If

        Catch ex As Exception
            Throw ex
        Finally
            CursorDefault()
        End Try

    End Sub

    ''' <summary>
    ''' Handles situations where the user clicks on the close button.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub CloseButtonClicked(ByVal sender As Object, ByVal e As EventArgs)
        ' With unsaved changes, Close takes the cancel path so that a derived cancel override
        ' runs.
        If Me.IsDirty = True Then
            OnCancelButton_Clicked(sender, e)
        Else
            OnCloseButton_Clicked(sender, e)
        End If
    End Sub

    ''' <summary>
    ''' Handles behavior when an Ok button is clicked.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Overridable Sub OnOkButton_Clicked(ByVal sender As Object, ByVal e As EventArgs)
        ' DialogResult is set before Close so that a ShowDialog caller sees OK.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Handles behavior when close button is clicked.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Overridable Sub OnCloseButton_Clicked(ByVal sender As Object, ByVal e As EventArgs)
        ' Cancel makes DialogCancelled return True for the caller.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Provides override behavior for the cancel button.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>
    ''' </remarks>
    Protected Overridable Sub OnCancelButton_Clicked(ByVal sender As Object, ByVal e As EventArgs)
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()

    End Sub

    ''' <summary>
    ''' Provides base behavior for saving messages.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Overridable Sub OnSaveButton_Clicked(ByVal sender As Object, ByVal e As EventArgs)
        ' The base class persists nothing. The steps run in order: IsDirty is cleared before
        ' Close so that FormClosing does not ask about discarding changes. Switching to View
        ' hides Save and Cancel, and OK is returned to a ShowDialog caller.
        Me.OnShowSaveSuccessConfirmationMessage()
        Me.IsDirty = False
        Me.FormMode = FormDisplayMode.View
        Me.DialogResult = System.Windows.Forms.DialogResult.OK

        Me.Close()
        Exit Sub

    End Sub

    ''' <summary>
    ''' Provides a mechanism to display a success message upon save.
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overridable Sub OnShowSaveSuccessConfirmationMessage()
        MyMessageBox.Show("Save was successfully completed.")
    End Sub

#End Region


End Class
