' Reports that an order number already exists for a customer account. The message names both
' values in fixed English text rather than a resource string.
Namespace Exceptions
Public Class DuplicateCustomerOrderException
    Inherits SageException

#Region " Private Members "
	Private _orderNo As String
	Private _customerNo As String
#End Region

	''' <summary>
	''' With no explicit MyBase.New, VB inserts a call to the parameterless SageException
	''' constructor.
	''' </summary>
	Public Sub New(ByVal orderNo As String, ByVal customerAccountNo As String)
		_orderNo = orderNo
        _customerNo = customerAccountNo
    End Sub

    Public Overrides ReadOnly Property Message() As String
        Get
            Return String.Format("Order number {0} for Customer Account {1} already exists in Sage. Unable to create order with the same order number", _orderNo, _customerNo)
        End Get
    End Property
End Class
End Namespace
