' Builds its message from two words supplied by the caller. For example, "Invoice" and "positive"
' produce "An Invoice must have a positive amount!".
Namespace Exceptions
Public Class InvalidAmountException
    Inherits SageException

#Region " Private Members "
    Private _objectName As String
    Private _expectedAmount As String

#End Region

    Public Sub New(ByVal objectName As String, ByVal expectedAmount As String)
        _objectName = objectName
        _expectedAmount = expectedAmount
    End Sub

    Public Overrides ReadOnly Property Message() As String
        Get
            Return String.Format("An {0} must have a {1} amount!", _objectName, _expectedAmount)
        End Get
    End Property
End Class
End Namespace
