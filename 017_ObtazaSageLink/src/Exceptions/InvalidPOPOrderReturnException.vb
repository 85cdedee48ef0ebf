' Reports a purchase order or return that was not found, identified by either a document number or
' a numeric ID. Each constructor sets only one of the two, and the other keeps its default.
Namespace Exceptions
Public Class InvalidPOPOrderReturnException
    Inherits SageException

#Region " Private Members "

	Private _popOrderReturnNumber As String = String.Empty
	Private _popOrderReturnId As Long = -1
#End Region

	Public Sub New(ByVal sopOrderReturnNumber As String)
		_popOrderReturnNumber = sopOrderReturnNumber
	End Sub

	Public Sub New(ByVal popOrderReturnId As Long)
		_popOrderReturnId = popOrderReturnId
	End Sub

	Public Overrides ReadOnly Property Message() As String
		Get
			' An empty number means the ID constructor was used, so New(42) gives "...given ID
			' (42)". An empty number passed to the string constructor also lands here and shows
			' -1.
			If _popOrderReturnNumber = String.Empty Then
				Return String.Format("No Order/Return found for the given ID ({0})", _popOrderReturnId)
			End If
			Return String.Format("No Order/Return found for the given document number ({0})", _popOrderReturnNumber)
		End Get
	End Property
End Class
End Namespace
