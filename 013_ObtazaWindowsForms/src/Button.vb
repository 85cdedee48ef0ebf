''' <summary>
''' The task of a ButtonPanel button; BaseForm routes its click by this type.
''' </summary>
Public Enum ButtonType
    Save
    Cancel
    Close
    Ok
End Enum

''' <summary>
''' A button created by a ButtonPanel, carrying the task it stands for.
''' </summary>
Public Class Button
    Inherits System.Windows.Forms.Button

    Private _type As ButtonType

    Public Sub New(ByVal type As ButtonType)
        _type = type
        Me.Text = If(type = ButtonType.Ok, "OK", type.ToString())
        Me.Name = "btn" & type.ToString()
        Me.Size = New Size(75, 23)
    End Sub

    ''' <summary>
    ''' Gets the task of the button.
    ''' </summary>
    Public ReadOnly Property Type() As ButtonType
        Get
            Return _type
        End Get
    End Property

End Class
