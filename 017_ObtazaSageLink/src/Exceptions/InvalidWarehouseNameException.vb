' Reports a warehouse name that is not set up in Sage, quoting the name.
Namespace Exceptions
Public Class InvalidWarehouseNameException
    Inherits SageException

#Region " Private Members "
	Private _warehouseName As String
#End Region

	Public Sub New(ByVal warehouseName As String)
		_warehouseName = warehouseName
	End Sub


	Public Overrides ReadOnly Property Message() As String
		Get
			Return String.Format("Warehouse: '{0}' is not setup in sage", _warehouseName)
		End Get
	End Property
End Class
End Namespace
