Imports Obtaza.CodeBase
Imports Obtaza.SageLink.Collections

Namespace ObjectStore.PurchaseLedger

#Region "Transaction Record Object"
    ''' <summary>
    ''' Transaction Record Object
    ''' </summary>
    ''' <remarks></remarks>
    Public Class TransactionRecord
        Inherits DataRecord

#Region "Properties"

        ''' <summary>
        ''' Denotes the Nominal Analysis Code list
        ''' </summary>
        Private _nominalAnaysis As New DataRecordCollection


        ''' <summary>
        ''' Denotes the Nominal Analysis Code list
        ''' </summary>
        Public Property NominalAnalysis() As DataRecordCollection
            Get
                ' The list is created with the record, so it starts empty rather than Nothing. The
                ' setter replaces the reference.
                Return _nominalAnaysis
            End Get
            Set(ByVal value As DataRecordCollection)
                _nominalAnaysis = value
            End Set
        End Property


        ''' <summary>
        ''' Denotes the Vat Analysis Code list
        ''' </summary>
        Private _vatAnalysis As New DataRecordCollection


        ''' <summary>
        ''' Denotes the Vat Analysis Code list
        ''' </summary>
        Public Property VATAnalysis() As DataRecordCollection
            Get
                ' VAT analysis is kept in its own list, apart from the nominal analysis. Nothing
                ' here checks that their totals agree.
                Return _vatAnalysis
            End Get
            Set(ByVal value As DataRecordCollection)
                _vatAnalysis = value
            End Set
        End Property

        ''' <summary>
        ''' Transaction date
        ''' </summary>
        Private _transactionDate As System.DateTime

        ''' <summary>
        ''' Transaction date
        ''' </summary>
        Public Property TransactionDate() As System.DateTime
            Get
                ' Only the date part is returned. The time of day is kept internally but never
                ' read back.
                Return _transactionDate.Date
            End Get
            Set(ByVal value As System.DateTime)
                _transactionDate = value
            End Set
        End Property

        ''' <summary>
        ''' Due Date
        ''' </summary>
        Private _dueDate As DateTime = MyDateTime.MinValue

        ''' <summary>
        ''' Due Date
        ''' </summary>
        Public Property DueDate() As DateTime
            Get
                ' This starts at MyDateTime.MinValue rather than the language default. Unlike
                ' TransactionDate, it is returned with its time part.
                Return _dueDate
            End Get
            Set(ByVal value As DateTime)
                _dueDate = value
            End Set
        End Property

        ''' <summary>
        ''' Supplier Account Number
        ''' </summary>
        Private _supplierAccountNumber As String = String.Empty

        ''' <summary>
        ''' Supplier Account Number
        ''' </summary>
        Public Property SupplierAccountNumber() As String
            Get
                Return _supplierAccountNumber
            End Get
            Set(ByVal value As String)
                _supplierAccountNumber = value
            End Set
        End Property

        ''' <summary>
        ''' Nominal Code
        ''' </summary>
        Private _nominalCode As String = String.Empty

        ''' <summary>
        ''' Nominal Code
        ''' </summary>
        Public Property NominalCode() As String
            Get
                Return _nominalCode
            End Get
            Set(ByVal value As String)
                _nominalCode = value
            End Set
        End Property

        ''' <summary>
        ''' Cost Centre
        ''' </summary>
        Private _costCentre As String = String.Empty


        ''' <summary>
        ''' Cost Centre
        ''' </summary>
        Public Property CostCentre() As String
            Get
                Return _costCentre
            End Get
            Set(ByVal value As String)
                _costCentre = value
            End Set
        End Property

        ''' <summary>
        ''' Department
        ''' </summary>
        Private _department As String = String.Empty


        ''' <summary>
        ''' Department
        ''' </summary>
        Public Property Department() As String
            Get
                Return _department
            End Get
            Set(ByVal value As String)
                _department = value
            End Set
        End Property

        ''' <summary>
        ''' Reference 1
        ''' </summary>
        Private _transactionReference As String = String.Empty

        ''' <summary>
        ''' Reference 1
        ''' </summary>
        Public Property TransactionReference() As String
            Get
                Return _transactionReference
            End Get
            Set(ByVal value As String)
                _transactionReference = value
            End Set
        End Property

        ''' <summary>
        ''' Second Reference
        ''' </summary>
        Private _secondReference As String = String.Empty

        ''' <summary>
        ''' Second Reference
        ''' </summary>
        Public Property SecondReference() As String
            Get
                Return _secondReference
            End Get
            Set(ByVal value As String)
                _secondReference = value
            End Set
        End Property

        ''' <summary>
        ''' Allocated Value
        ''' </summary>
        Private _allocatedValue As Decimal
        ''' <summary>
        ''' Allocated Value
        ''' </summary>
        Public Property AllocatedValue() As Decimal
            Get
                ' The allocated value is stored as given. It is not derived from the goods value
                ' or the cheque values.
                Return _allocatedValue
            End Get
            Set(ByVal value As Decimal)
                _allocatedValue = value
            End Set
        End Property


        ''' <summary>
        ''' Tax Code
        ''' </summary>
        Private _taxCode As String = String.Empty
        ''' <summary>
        ''' Tax Code
        ''' </summary>
        Public Property TaxCode() As String
            Get
                ' A Nothing assigned through the setter is turned into an empty string on the next
                ' read, so TaxCode never returns Nothing. The empty string is stored as well as
                ' returned.
                If _taxCode Is Nothing Then
                    _taxCode = String.Empty
                End If
                Return _taxCode
            End Get
            Set(ByVal value As String)
                ' The setter itself accepts Nothing. The getter covers that case.
                _taxCode = value
            End Set
        End Property


        Private _bankReference As String = String.Empty

        ''' <summary>
        ''' Bank Reference
        ''' </summary>
        Public Property BankReference() As String
            Get
                Return _bankReference
            End Get
            Set(ByVal value As String)
                _bankReference = value
            End Set
        End Property


        ''' <summary>
        ''' Exchange Rate
        ''' </summary>
        Private _exchangeRate As Decimal
        ''' <summary>
        ''' Exchange Rate
        ''' </summary>
        Public Property ExchangeRate() As Decimal
            Get
                ' The rate is zero by default. This class does not use it to convert between the
                ' two cheque values.
                Return _exchangeRate
            End Get
            Set(ByVal value As Decimal)
                _exchangeRate = value
            End Set
        End Property

        ''' <summary>
        ''' Type of transaction
        ''' </summary>
        Private _transactionType As TransactionTypeEnum

        ''' <summary>
        ''' Type of transaction
        ''' </summary>
        Public Property TransactionType() As TransactionTypeEnum
            Get
                Return _transactionType
            End Get
            Set(ByVal value As TransactionTypeEnum)
                _transactionType = value
            End Set
        End Property

        ''' <summary>
        ''' Returned URN
        ''' </summary>
        Private _returnedURN As Long

        ''' <summary>
        ''' Returned URN
        ''' </summary>
        Public Property ReturnedURN() As Long
            Get
                ' This is held as a Long, whereas the allocation records hold URNs as strings.
                Return _returnedURN
            End Get
            Set(ByVal value As Long)
                _returnedURN = value
            End Set
        End Property

        ''' <summary>
        ''' Goods Value
        ''' </summary>
        Private _goodsValue As Decimal

        ''' <summary>
        ''' Goods Value
        ''' </summary>
        ''' <remarks>If the calling programme has flagged that this is a Payment Receipt 
        ''' then always return ChequeValueInBase Currrency</remarks>
        Public Property GoodsValue() As Decimal
            Get
                ' With the flag set, reads return the base-currency cheque value whatever was last
                ' assigned to GoodsValue. Setting ChequeValueInBaseCurrency = 120 and then
                ' GoodsValue = 100 reads 120 with the flag on and 100 with it off.
                If _isBaseCurrencyPaymentReceipt Then
                    Return _chequeValueInBaseCurrency
                Else
                    Return _goodsValue
                End If
            End Get
            Set(ByVal value As Decimal)
                ' This writes only the goods field. With the flag on, the assignment has no
                ' visible effect until the flag is cleared.
                _goodsValue = value
            End Set
        End Property

        ''' <summary>
        ''' For a base currency payment receipt, this will be set to true since this cheque
        ''' value will be shown in the accounts home currency
        ''' </summary>
        Private _isBaseCurrencyPaymentReceipt As Boolean = False

        ''' <summary>
        ''' For a base currency payment receipt, we determine whether this will be set to true
        ''' </summary>
        Public Property IsBaseCurrencyPaymentReceipt() As Boolean
            Get
                Return _isBaseCurrencyPaymentReceipt
            End Get
            Set(ByVal value As Boolean)
                ' Changing the flag switches which field GoodsValue reads, without copying either
                ' value.
                _isBaseCurrencyPaymentReceipt = value
            End Set
        End Property


        ''' <summary>
        ''' For all currencies including Base - the value assigned to the payment/receipt
        ''' </summary>
        Private _chequeValueInBaseCurrency As Decimal = 0

        ''' <summary>
        ''' For all currencies including Base - the value assigned to the payment/receipt
        ''' </summary>
        Public Property ChequeValueInBaseCurrency() As Decimal
            Get
                Return _chequeValueInBaseCurrency
            End Get
            Set(ByVal value As Decimal)
                ' The order of assignment matters, because this setter also overwrites the goods
                ' value. Setting GoodsValue = 100 and then ChequeValueInBaseCurrency = 120 leaves
                ' GoodsValue reading 120 whether the flag is on or off.
                _chequeValueInBaseCurrency = value
                'when we deal with payment/receipt payment we set the goodsvalue to the cheque value
                'in base currency since we'll be using the Pay/Rec/Sales/Purch Invoice Price value
                'and that is always displayed in base currency.
                _goodsValue = value
            End Set
        End Property


        ''' <summary>
        ''' For all currencies including Base - the value assigned to the payment/receipt
        ''' </summary>
        Private _chequeValueInAccountCurrency As Decimal = 0

        ''' <summary>
        ''' For all currencies including Base - the value assigned to the payment/receipt
        ''' </summary>
        Public Property ChequeValueInAccountCurrency() As Decimal
            Get
                ' The account-currency value stands alone. It is not copied into the goods value,
                ' and GoodsValue never reads it.
                Return _chequeValueInAccountCurrency
            End Get
            Set(ByVal value As Decimal)
                _chequeValueInAccountCurrency = value
            End Set
        End Property
#End Region

    End Class
#End Region

End Namespace
