''' <summary>
''' Gives the library's VB code the shared Application.DataServer. A module member is promoted
''' in VB, so Application here wins over System.Windows.Forms.Application; C# sees only the
''' module, never a type named Application.
''' </summary>
Public Module ApplicationModule

    Private ReadOnly _application As New SharedApplication

    ''' <summary>
    ''' Gets the holder of the shared data server.
    ''' </summary>
    Public ReadOnly Property Application() As SharedApplication
        Get
            Return _application
        End Get
    End Property

End Module

''' <summary>
''' Holds the connection to the SQL Server database that the program sets once at start.
''' </summary>
Public Class SharedApplication

    Private _dataServer As Obtaza.Data.Core.ServerConnection

    ''' <summary>
    ''' Gets or sets the current database connection.
    ''' </summary>
    Public Property DataServer() As Obtaza.Data.Core.ServerConnection
        Get
            Return _dataServer
        End Get
        Set(ByVal value As Obtaza.Data.Core.ServerConnection)
            _dataServer = value
        End Set
    End Property

End Class
