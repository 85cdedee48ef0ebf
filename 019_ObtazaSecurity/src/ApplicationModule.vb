''' <summary>
''' Gives this library's code the program's Application.DataServer. It hands on the holder of
''' Obtaza.Windows.Forms, so both libraries work on the one connection the program sets. A module
''' member is promoted in VB, so Application here wins over System.Windows.Forms.Application; C#
''' sees only the module, never a type named Application.
''' </summary>
Public Module ApplicationModule

    ''' <summary>
    ''' Gets the holder of the shared data server.
    ''' </summary>
    Public ReadOnly Property Application() As Obtaza.Windows.Forms.SharedApplication
        Get
            Return Obtaza.Windows.Forms.ApplicationModule.Application
        End Get
    End Property

End Module
