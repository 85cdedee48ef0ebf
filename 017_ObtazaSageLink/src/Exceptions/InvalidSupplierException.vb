' Reports a supplier account reference as invalid, showing it in parentheses.
Namespace Exceptions
Public Class InvalidSupplierException
    Inherits SageException

#Region " Private Members "
	Private _supplierRefNo As String
#End Region

	Public Sub New(ByVal supplierRefNo As String)
		_supplierRefNo = supplierRefNo
	End Sub


	Public Overrides ReadOnly Property Message() As String
		Get
			Return String.Format("Invalid Supplier Account ({0})", _supplierRefNo)
		End Get
	End Property
End Class
End Namespace
