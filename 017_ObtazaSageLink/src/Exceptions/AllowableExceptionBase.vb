' Common base type that lets AllowableExceptionCollection hold business-logic exceptions.
Namespace Exceptions
Public Class AllowableExceptionBase
	Inherits Exception

#Region " Constructors "

	Public Sub New()
		MyBase.New()
	End Sub

#End Region

End Class
End Namespace
