' Fixed-message exception reporting that orders could not be locked for allocation; it carries no
' data.
Imports Obtaza.SageLink.Exceptions

Namespace Exceptions
Public Class UnableToLockOrderException
    Inherits SageException

#Region " Constructors "

    Public Sub New()
        MyBase.New()
    End Sub

#End Region 'Constructors

#Region " Message Property "

    Public Overrides ReadOnly Property Message() As String
        Get
            Return "Unable to lock orders for allocation!"
        End Get
    End Property

#End Region 'Message Property

End Class
End Namespace
