' Reports a sales order or return number for which nothing was found. The number is shown in
' parentheses in the message.
Namespace Exceptions
Public Class InvalidSOPOrderReturnNumberException
    Inherits SageException

#Region " Private Members "
	Private _sopOrderReturnNumber As String
#End Region

    Public Sub New(ByVal sopOrderReturnNumber As String)
        _sopOrderReturnNumber = sopOrderReturnNumber
    End Sub


    Public Overrides ReadOnly Property Message() As String
        Get
            Return String.Format("No Order/Return found for the given Number ({0})", _sopOrderReturnNumber)
        End Get
    End Property
End Class
End Namespace
