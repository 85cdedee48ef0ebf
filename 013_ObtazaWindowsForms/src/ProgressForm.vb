''' <summary>
''' A small window showing the progress of a long task: a title, the current step, a progress
''' bar and a Cancel button that raises OnCancelPressed.
''' </summary>
Public Class ProgressForm
    Inherits Form

    Public Delegate Sub OnCancelPressedEventHandler()

    ''' <summary>
    ''' Raised when the user presses Cancel; the task decides when to stop.
    ''' </summary>
    Public Event OnCancelPressed As OnCancelPressedEventHandler

    Private _titleLabel As Label
    Private _stepLabel As Label
    Private _progressBar As ProgressBar
    Private WithEvents _cancelButton As System.Windows.Forms.Button

    Public Sub New()
        _titleLabel = New Label()
        _titleLabel.Font = New Font(Font, FontStyle.Bold)
        _titleLabel.SetBounds(12, 10, 376, 20)
        _stepLabel = New Label()
        _stepLabel.SetBounds(12, 35, 376, 20)
        _progressBar = New ProgressBar()
        _progressBar.SetBounds(12, 60, 376, 20)
        _cancelButton = New System.Windows.Forms.Button()
        _cancelButton.Text = "Cancel"
        _cancelButton.SetBounds(313, 90, 75, 23)
        Controls.AddRange(New Control() {_titleLabel, _stepLabel, _progressBar, _cancelButton})
        ClientSize = New Size(400, 125)
        FormBorderStyle = FormBorderStyle.FixedDialog
        ControlBox = False
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterScreen
    End Sub

    Public Property ProgressTitle() As String
        Get
            Return _titleLabel.Text
        End Get
        Set(ByVal value As String)
            _titleLabel.Text = value
            Text = value
        End Set
    End Property

    Public Property ProgressStepDescription() As String
        Get
            Return _stepLabel.Text
        End Get
        Set(ByVal value As String)
            _stepLabel.Text = value
        End Set
    End Property

    ''' <summary>
    ''' The bar grows its maximum when the value passes it.
    ''' </summary>
    Public Property ProgressValue() As Integer
        Get
            Return _progressBar.Value
        End Get
        Set(ByVal value As Integer)
            If value > _progressBar.Maximum Then _progressBar.Maximum = value
            _progressBar.Value = value
        End Set
    End Property

    Public Property ProgressMax() As Integer
        Get
            Return _progressBar.Maximum
        End Get
        Set(ByVal value As Integer)
            _progressBar.Maximum = value
        End Set
    End Property

    Private Sub _cancelButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _cancelButton.Click
        RaiseEvent OnCancelPressed()
    End Sub

End Class
