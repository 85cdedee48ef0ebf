Namespace ObjectStore.PurchaseLedger

#Region "Purchase Ledger"
#Region "Allocation Record"
    ''' <summary>
    ''' Allocation Record Object
    ''' </summary>
    ''' <remarks></remarks>
    Public Class AllocationRecord
        Inherits DataRecord

#Region "Properties"

        ''' <summary>
        ''' Supplier Account Reference
        ''' </summary>
        Private _accountRef As String
        ''' <summary>
        ''' Supplier Account Reference
        ''' </summary>
        Public Property SupplierAccountReference() As String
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
                ' URNs are held as strings here, while transaction records hand back a Long
                ' ReturnedURN. A value copied across needs converting.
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
                ' Unlike the transaction dates, the allocation date is returned with its time part
                ' intact.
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
        ''' All fields start unset: the strings as Nothing, the date as DateTime.MinValue and the
        ''' amount as zero.
        ''' </summary>
        Sub New()
        End Sub


    End Class
#End Region
#End Region

End Namespace
