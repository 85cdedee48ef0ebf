''' <summary>
''' Names a control that failed validation; a form sets Ignore to let it pass.
''' </summary>
Public Class InvalidControlEventArgs
    Inherits EventArgs

    Private _control As Control
    Private _ignore As Boolean

    Public Sub New(ByVal control As Control)
        _control = control
    End Sub

    ''' <summary>
    ''' Gets the name of the invalid control.
    ''' </summary>
    Public ReadOnly Property Name() As String
        Get
            Return _control.Name
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets whether the control is to be left unmarked.
    ''' </summary>
    Public Property Ignore() As Boolean
        Get
            Return _ignore
        End Get
        Set(ByVal value As Boolean)
            _ignore = value
        End Set
    End Property

End Class
