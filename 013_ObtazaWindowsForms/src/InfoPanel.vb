''' <summary>
''' A strip at the top of a form that shows a line of guidance text.
''' </summary>
Public Class InfoPanel
    Inherits System.Windows.Forms.Panel

    Private _infoLabel As New Label

    Public Sub New()
        _infoLabel.Dock = DockStyle.Fill
        _infoLabel.TextAlign = ContentAlignment.MiddleLeft
        _infoLabel.Padding = New Padding(6, 0, 6, 0)
        Me.Controls.Add(_infoLabel)
    End Sub

    ''' <summary>
    ''' Gets or sets the text shown.
    ''' </summary>
    Public Property InfoText() As String
        Get
            Return _infoLabel.Text
        End Get
        Set(ByVal value As String)
            _infoLabel.Text = value
        End Set
    End Property

End Class
