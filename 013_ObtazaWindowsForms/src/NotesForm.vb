''' <summary>
''' A dialog that asks for a note, such as the reason an account is disabled.
''' </summary>
Public Class NotesForm
    Inherits BaseForm

    Private _txtNotes As New TextBox

    Public Sub New()
        Dim panel As New ButtonPanel
        panel.LayoutType = ButtonPanelLayoutType.OkCancel
        panel.Dock = DockStyle.Bottom
        panel.Height = 40

        _txtNotes.Multiline = True
        _txtNotes.MaxLength = 255
        _txtNotes.Dock = DockStyle.Fill
        Me.ClientSize = New Size(360, 180)
        Me.Controls.Add(_txtNotes)
        Me.Controls.Add(panel)
        Me.Text = "Notes"
        MyBase.InitializeForm(True)
    End Sub

    ''' <summary>
    ''' Gets the note typed.
    ''' </summary>
    Public ReadOnly Property Notes() As String
        Get
            Return _txtNotes.Text
        End Get
    End Property

End Class
