' Fixed-message exception stating that a credit note must have a negative amount; it carries no
' data.
Namespace Exceptions
Public Class InvalidCreditNoteAmountException
    Inherits SageException


    Public Sub New()
        MyBase.New()
    End Sub

    Public Overrides ReadOnly Property Message() As String
        Get
            Return "An Credit Note must have a negative amount!"
        End Get
    End Property
End Class
End Namespace
