' Reports a pro forma document number for which nothing was found. The number is shown in
' parentheses in the message.
Namespace Exceptions
Public Class InvalidSOPProformaDocumentNumberException
    Inherits SageException

#Region " Private Members "
    Private _sopProformaNumber As String
#End Region

    Public Sub New(ByVal sopProformaNumber As String)
        _sopProformaNumber = sopProformaNumber
    End Sub

    Public Overrides ReadOnly Property Message() As String
        Get
            Return String.Format("No Proforma found for the given number ({0})", _sopProformaNumber)
        End Get
    End Property
End Class
End Namespace
