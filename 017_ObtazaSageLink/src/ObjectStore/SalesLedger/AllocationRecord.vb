' Holds one sales-ledger allocation as plain fields on a DataRecord subclass: a customer account,
' the credit and debit identifiers it links, a date and an amount. A read-only ToString property
' joins the account, credit, debit and amount with slashes.
Namespace ObjectStore.SalesLedger
#Region "Sales Ledger"
#Region "Allocation Record"
    ''' <summary>
    ''' Allocation Record Object
    ''' </summary>
    ''' <remarks></remarks>
    Public Class AllocationRecord
        Inherits DataRecord

#Region "Properties"

        ''' <summary>
        ''' Customer Account Reference
        ''' </summary>
        Private _accountRef As String
        ''' <summary>
        ''' Customer Account Reference
        ''' </summary>
        Public Property CustomerAccountReference() As String
            Get
                Return _accountRef
            End Get
            Set(ByVal value As String)
                _accountRef = value
            End Set
        End Property

        ''' <summary>
        ''' Credit URN 
        ''' </summary>
        Private _creditURN As String
        ''' <summary>
        ''' Credit URN 
        ''' </summary>
        Public Property CreditURN() As String
            Get
                ' The credit and debit identifiers are held as strings rather than numbers, and
                ' neither is parsed or checked.
                Return _creditURN
            End Get
            Set(ByVal value As String)
                _creditURN = value
            End Set
        End Property

        ''' <summary>
        ''' Debit URN 
        ''' </summary>
        Private _debitURN As String
        ''' <summary>
        ''' Debit URN 
        ''' </summary>
        Public Property DebitURN() As String
            Get
                Return _debitURN
            End Get
            Set(ByVal value As String)
                _debitURN = value
            End Set
        End Property

        ''' <summary>
        ''' Allocation Date 
        ''' </summary>
        Private _allocationDate As DateTime
        ''' <summary>
        ''' Allocation Date 
        ''' </summary>
        Public Property AllocationDate() As DateTime
            Get
                ' Unlike the transaction-date getters in the nominal-ledger records, this returns
                ' the full DateTime including any time of day, and an unset value is the DateTime
                ' default.
                Return _allocationDate
            End Get
            Set(ByVal value As DateTime)
                _allocationDate = value
            End Set
        End Property


        ''' <summary>
        ''' Allocation Amount
        ''' </summary>
        Private _allocationAmount As Decimal
        ''' <summary>
        ''' Allocation Amount
        ''' </summary>
        Public Property AllocationAmount() As Decimal
            Get
                Return _allocationAmount
            End Get
            Set(ByVal value As Decimal)
                _allocationAmount = value
            End Set
        End Property
#End Region


        ''' <summary>
        ''' This is a property, not an override of the inherited ToString method, so calls made
        ''' through a base-class or Object reference do not reach it.
        ''' </summary>
        Public ReadOnly Property ToString() As String
            Get
                ' The amount is formatted with the current culture: for account A1, credit 12,
                ' debit 34 and amount 50.00, the result is A1/12/34/50.00. Unset strings give
                ' empty segments, so an untouched record yields ///0.
                Return String.Format("{0}/{1}/{2}/{3}", CustomerAccountReference, CreditURN, DebitURN, AllocationAmount)
            End Get
        End Property

        Sub New()
        End Sub

    End Class
#End Region
#End Region

End Namespace
