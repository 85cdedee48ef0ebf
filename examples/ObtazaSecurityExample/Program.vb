''' <summary>
''' Starts the example window.
''' </summary>
Public Module Program

    Public Sub Main()
        System.Windows.Forms.Application.EnableVisualStyles()
        System.Windows.Forms.Application.Run(New MainForm)
    End Sub

End Module
