' Returns the caller's description unchanged as Message, so the caller supplies the entire text.
Namespace Exceptions
Public Class MissingDataException
    Inherits SageException

#Region " Private Members "
	Private _description As String
#End Region

    Public Sub New(ByVal description As String)
        _description = description
    End Sub

    Public Overrides ReadOnly Property Message() As String
        Get
            Return _description
        End Get
    End Property

End Class
End Namespace
