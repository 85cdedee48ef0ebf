''' <summary>
''' A separator line between groups of fields; its size and back colour make the line.
''' </summary>
Public Class VerticalLine
    Inherits System.Windows.Forms.Control

    Public Sub New()
        Me.TabStop = False
    End Sub

End Class
