' Reports a stock item code that is not set up in Sage, quoting the code in the message.
Namespace Exceptions
Public Class InvalidStockItemCodeException
    Inherits SageException

#Region " Private Members "
    Private _stockItemCode As String
#End Region

    Public Sub New(ByVal stockItemCode As String)
        _stockItemCode = stockItemCode
    End Sub

    Public Overrides ReadOnly Property Message() As String
        Get
            Return String.Format("Stock Item Code '{0}' is not setup in Sage", _stockItemCode)
        End Get
    End Property
End Class
End Namespace
