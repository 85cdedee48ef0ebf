' Reports a customer account number that does not exist in Sage for the selected company. The
' number appears in quotes in the message.
Namespace Exceptions
Public Class InvalidCustomerException
    Inherits SageException

#Region " Private Members "
    Private _customerRefNo As String
#End Region

    Public Sub New(ByVal customerRefNo As String)
        _customerRefNo = customerRefNo
    End Sub

    Public Overrides ReadOnly Property Message() As String
        Get
            Return String.Format("Customer Account Number '{0}' does not exists in Sage for the selected company", _customerRefNo)
        End Get
    End Property
End Class
End Namespace
