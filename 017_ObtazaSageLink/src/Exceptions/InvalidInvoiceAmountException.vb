' Fixed-message exception stating that an invoice must have a positive amount; it carries no data.
Namespace Exceptions
Public Class InvalidInvoiceAmountException
    Inherits SageException


    Public Sub New()
        MyBase.New()
    End Sub

    Public Overrides ReadOnly Property Message() As String
        Get
            Return "An Invoice must have a positive amount!"
        End Get
    End Property
End Class
End Namespace
