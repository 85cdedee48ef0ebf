' Five sealed exception classes. Each keeps one identifier and builds Message by placing that
' identifier into a format string from the project resources. Only the two "already exists"
' classes (account and nominal specification) derive from AllowableExceptionBase, so only they fit
' in AllowableExceptionCollection. The order and on-hold classes derive straight from Exception
' rather than SageException. Each class exposes its identifier through a read-only property so a
' handler can act on it without parsing the text.
Namespace Exceptions

Public NotInheritable Class DuplicateOrderException
    Inherits Exception

#Region " Private Members "

	Private _orderNo As String

#End Region

#Region " Public Properties "

	Public ReadOnly Property OrderNo() As String
		Get
			Return _orderNo
		End Get
	End Property

#End Region 'Public Properties

	Public Sub New(ByVal orderNo As String)
		MyBase.New()
		_orderNo = orderNo
	End Sub

	Public Overrides ReadOnly Property Message() As String
		Get
			' The wording comes from the resource string and OrderNo fills placeholder {0};
			' String.Format throws FormatException if that resource refers to any index above {0}.
			Return String.Format(My.Resources.DuplicateOrderNoMessage, OrderNo)
		End Get
	End Property

End Class

Public NotInheritable Class CustomerOnHoldException
	Inherits Exception

#Region " Private Members "

	Private _customerAccountNo As String

#End Region

#Region " Public Properties "

	''' <summary>
	''' The property is named AccountReference, while the field is named for the customer account
	''' number; both hold the value given to the constructor.
	''' </summary>
	Public ReadOnly Property AccountReference() As String
		Get
			Return _customerAccountNo
		End Get
	End Property

#End Region 'Public Properties

	Public Sub New(ByVal accountRef As String)
		MyBase.New()
		_customerAccountNo = accountRef
	End Sub


	Public Overrides ReadOnly Property Message() As String
		Get
			Return String.Format(My.Resources.CustomerAccountOnHoldMessage, AccountReference)
		End Get
	End Property

End Class

Public NotInheritable Class SupplierOnHoldException
	Inherits Exception

#Region " Private Members "

	Private _supplierAccountNo As String

#End Region 'Private Members

#Region " Public Properties "

	''' <summary>
	''' Same pattern as the customer on-hold exception, but the supplier message comes from a
	''' different resource string.
	''' </summary>
	Public ReadOnly Property AccountReference() As String
		Get
			Return _supplierAccountNo
		End Get
	End Property

#End Region 'Public Properties

	Public Sub New(ByVal accountRef As String)
		MyBase.New()
		_supplierAccountNo = accountRef
	End Sub


	Public Overrides ReadOnly Property Message() As String
		Get
			Return String.Format(My.Resources.SupplierAccountOnHoldMessage, AccountReference)
		End Get
	End Property

End Class

''' <summary>
''' Because it derives from AllowableExceptionBase, unlike the order and on-hold exceptions above,
''' this class can be collected in AllowableExceptionCollection.
''' </summary>
Public NotInheritable Class AccountAlreadyExistException
	Inherits AllowableExceptionBase

#Region " Private Members "

	Private _accountCode As String

#End Region

#Region " Public Properties "

	Public ReadOnly Property AccountCode() As String
		Get
			Return _accountCode
		End Get
	End Property

#End Region 'Public Properties

	Public Sub New(ByVal accountCode As String)
		MyBase.New()
		_accountCode = accountCode
	End Sub

	Public Overrides ReadOnly Property Message() As String
		Get
			' Reads the field directly rather than the AccountCode property; both give the same
			' value.
			Return String.Format(My.Resources.AccountAlreadyExistMessage, _accountCode)
		End Get
	End Property

End Class

Public NotInheritable Class NominalSpecificationAlreadyExistException
    Inherits AllowableExceptionBase
    
#Region " Private Members "

    Private _nomSpec As String

#End Region

#Region " Public Properties "

    Public ReadOnly Property NominalSpecification() As String
        Get
            Return _nomSpec
        End Get
    End Property

#End Region 'Public Properties

    Public Sub New(ByVal nominalSpecification As String)
        MyBase.New()
        _nomSpec = nominalSpecification
    End Sub

    Public Overrides ReadOnly Property Message() As String
        Get
            Return String.Format(My.Resources.DuplicateNominalSpecificationWarningMessage, NominalSpecification)
        End Get
    End Property
End Class
End Namespace
