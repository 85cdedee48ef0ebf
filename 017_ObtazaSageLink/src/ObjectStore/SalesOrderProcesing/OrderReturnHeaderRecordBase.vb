' Models the header of a sales order, sales return or proforma. Three small subclasses each pass a
' fixed OrderTypeEnum to the abstract base, so the read-only OrderType cannot change after
' construction. The base holds line items, delivery and invoice addresses, dates, discount terms,
' totals, an ID and payment-with-order details. Most properties store and return values unchanged.
' The exceptions are the lazily created LineItems collection, the date getters that drop the time
' of day, and the PaymentWithOrder setter, which refuses True on a proforma. Totals are held apart
' from the line items and never recalculated from them.
Imports Obtaza.SageLink.Collections
Imports Obtaza.SageLink.Base
Imports Obtaza.CodeBase
Imports System

Namespace ObjectStore.SalesOrderProcesing

    ' Note - this whole structure may need to change as this GUI will determine whether we have 
    ' a sales order, a sales return, a proforma or a pick list. .. is this handled by an enumerated field? probably
    ' VB wise though each order type will almost certainly have its own class. For example a Sales Return may take the 
    ' posted invoice number or Returned Invoice Number as a parameter.
    Public Class OrderHeaderRecord
        Inherits OrderReturnHeaderRecordBase
        ''' <summary>
        ''' Fixes the type to SalesOrder. Since the base is MustInherit, a subclass constructor is
        ''' the only way to obtain a header.
        ''' </summary>
        Public Sub New()
            MyBase.New(OrderTypeEnum.SalesOrder)
        End Sub
    End Class

    Public Class ReturnHeaderRecord
        Inherits OrderReturnHeaderRecordBase
        ''' <summary>
        ''' Fixes the type to SalesReturn. ReturnedInvoiceNumber is available on every header type
        ''' and is not required here.
        ''' </summary>
        Public Sub New()
            MyBase.New(OrderTypeEnum.SalesReturn)
        End Sub
    End Class

    Public Class ProformaHeaderRecord
        Inherits OrderReturnHeaderRecordBase
        ''' <summary>
        ''' Fixes the type to Proforma, which makes the PaymentWithOrder setter reject True for this
        ''' instance.
        ''' </summary>
        Public Sub New()
            MyBase.New(OrderTypeEnum.Proforma)
        End Sub
    End Class

    'This is an abstract base class which forces the user to use ProformaHeaderRecord,
    ' etc... in VB.NET code strongly-typed order classes help to prevent unwanted situations,
    ' like a Proforma Order posted with a payment
    Public MustInherit Class OrderReturnHeaderRecordBase
        Inherits DataRecord

        ''' <summary>
        ''' Stays Nothing until first read through LineItems, which then creates an empty
        ''' collection.
        ''' </summary>
        Private _lineItems As DataRecordCollection
        ''' <summary>
        ''' Both address records are created with the header, so a new instance returns an object
        ''' for each unless a caller assigns Nothing.
        ''' </summary>
        Private _deliveryAddressRecord As New DeliveryAddressRecord
        Private _invoiceAddressRecord As New InvoiceAddressRecord
        Private _orderDate As Date
        ''' <summary>
        ''' The SalesOrder initialiser is always overwritten by the constructor, which every
        ''' subclass calls with its own type.
        ''' </summary>
        Private _orderType As OrderTypeEnum = OrderTypeEnum.SalesOrder
        ''' <summary>
        ''' FullEntry unless a caller changes it. Unlike OrderType, this stays settable.
        ''' </summary>
        Private _orderEntryType As OrderEntryTypeEnum = OrderEntryTypeEnum.FullEntry
        Private _documentDiscountPercentValue As Decimal
        Private _settlementDiscountPercent As Decimal
        Private _settlementDiscountDays As Integer
        ''' <summary>
        ''' Nothing by default, as are the account number and returned invoice number; only
        ''' _customerDocumentNo starts empty. OrderCollection.Add checks for duplicates only once
        ''' this field holds a non-empty value.
        ''' </summary>
        Private _orderNumber As String
        Private _cstomerAccountNumber As String
        Private _customerDocumentNo As String = String.Empty
        Private _returnedInvoiceNumber As String
        ''' <summary>
        ''' Plain stored totals. Nothing here sums LineItems into them, so they can differ from the
        ''' lines.
        ''' </summary>
        Private _totalNetValue As Decimal
        Private _totalGrossValue As Decimal
        Private _totalTaxValue As Decimal
        Private _invoiceDate As Date
        Private _requestedDeliveryDate As Date
        Private _promisedDeliveryDate As Date

        ''' <summary>
        ''' Defaults to 0 until a caller assigns it.
        ''' </summary>
        Private _sageOrderReturnID As Int64

        ' Extensions for paylink processing
        Private _paymentWithOrder As Boolean
        Private _paymentBankReference As String
        Private _paymentReference As String
        Private _paymentType As PaymentWithOrderTypeEnum
        Private _paymentValue As Decimal

        Public Sub New(ByVal orderType As OrderTypeEnum)
            _orderType = orderType
        End Sub

        Public Property LineItems() As DataRecordCollection
            Get
                ' Lazy creation means a header whose collection was set to Nothing gets a fresh,
                ' empty collection on the next read. Callers never receive Nothing here.
                If _lineItems Is Nothing Then
                    _lineItems = New DataRecordCollection
                End If
                Return _lineItems
            End Get
            Set(ByVal value As DataRecordCollection)
                _lineItems = value
            End Set
        End Property

        Public Property DeliveryAddress() As DeliveryAddressRecord
            Get
                Return _deliveryAddressRecord
            End Get
            Set(ByVal value As DeliveryAddressRecord)
                _deliveryAddressRecord = value
            End Set
        End Property

        Public Property InvoiceAddress() As InvoiceAddressRecord
            Get
                Return _invoiceAddressRecord
            End Get
            Set(ByVal value As InvoiceAddressRecord)
                _invoiceAddressRecord = value
            End Set
        End Property

        Public Property OrderDate() As Date
            Get
                ' Returns only the date part while the stored value keeps the assigned time.
                ' InvoiceDate and both delivery dates do the same.
                Return _orderDate.Date
            End Get
            Set(ByVal value As Date)
                _orderDate = value
            End Set
        End Property

        ''' <summary>
        ''' Has no setter, so the type is decided by which subclass was constructed.
        ''' </summary>
        Public ReadOnly Property OrderType() As OrderTypeEnum
            Get
                Return _orderType
            End Get
        End Property

        Public Property OrderEntryType() As OrderEntryTypeEnum
            Get
                Return _orderEntryType
            End Get
            Set(ByVal value As OrderEntryTypeEnum)
                _orderEntryType = value
            End Set
        End Property

        Public Property DocumentDiscountPercentValue() As Decimal
            Get
                Return _documentDiscountPercentValue
            End Get
            Set(ByVal value As Decimal)
                _documentDiscountPercentValue = value
            End Set
        End Property

        Public Property SettlementDiscPercent() As Decimal
            Get
                Return _settlementDiscountPercent
            End Get
            Set(ByVal value As Decimal)
                _settlementDiscountPercent = value
            End Set
        End Property

        Public Property SettlementDiscountDays() As Integer
            Get
                Return _settlementDiscountDays
            End Get
            Set(ByVal value As Integer)
                _settlementDiscountDays = value
            End Set
        End Property

        Public Property OrderNumber() As String
            Get
                Return _orderNumber
            End Get
            Set(ByVal value As String)
                _orderNumber = value
            End Set
        End Property

        Public Property CustomerAccountNumber() As String
            Get
                Return _cstomerAccountNumber
            End Get
            Set(ByVal value As String)
                _cstomerAccountNumber = value
            End Set
        End Property

        Public Property CustomerDocumentNo() As String
            Get
                Return _customerDocumentNo
            End Get
            Set(ByVal value As String)
                _customerDocumentNo = value
            End Set
        End Property

        Public Property ReturnedInvoiceNumber() As String
            Get
                Return _returnedInvoiceNumber
            End Get
            Set(ByVal value As String)
                _returnedInvoiceNumber = value
            End Set
        End Property

        Public Property TotalNetValue() As Decimal
            Get
                Return _totalNetValue
            End Get
            Set(ByVal value As Decimal)
                _totalNetValue = value
            End Set
        End Property

        Public Property TotalGrossValue() As Decimal
            Get
                Return _totalGrossValue
            End Get
            Set(ByVal value As Decimal)
                _totalGrossValue = value
            End Set
        End Property

        Public Property TotalTaxValue() As Decimal
            Get
                Return _totalTaxValue
            End Get
            Set(ByVal value As Decimal)
                _totalTaxValue = value
            End Set
        End Property

        Public Property InvoiceDate() As Date
            Get
                Return _invoiceDate.Date
            End Get
            Set(ByVal value As Date)
                _invoiceDate = value
            End Set
        End Property

        Public Property RequestedDeliveryDate() As Date
            Get
                Return _requestedDeliveryDate.Date
            End Get
            Set(ByVal value As Date)
                _requestedDeliveryDate = value
            End Set
        End Property

        Public Property PromisedDeliveryDate() As Date
            Get
                Return _promisedDeliveryDate.Date
            End Get
            Set(ByVal value As Date)
                _promisedDeliveryDate = value
            End Set
        End Property

        Public Property SageOrderReturnID() As Int64
            Get
                Return _sageOrderReturnID
            End Get
            Set(ByVal value As Int64)
                _sageOrderReturnID = value
            End Set
        End Property


        Public Property PaymentWithOrder() As Boolean
            Get
                Return _paymentWithOrder
            End Get
            Set(ByVal value As Boolean)
                ' Setting True on a Proforma throws. Setting False is always accepted. The other
                ' payment properties carry no such check and accept any value for any order type.
                'We cannot post Proforma Order with payment, 
                ' it leads to stack overflow (forgot stack trace), 
                'bring platform down in some cases
                If value AndAlso OrderType = OrderTypeEnum.Proforma Then
                    Throw New Exception("Proforma Orders cannot be posted with Payment!")
                End If
                ' Only reached when the proforma check passes, and the field starts False, so it
                ' never holds True on a proforma header.
                _paymentWithOrder = value
            End Set
        End Property

        Public Property PaymentBankReference() As String
            Get
                Return _paymentBankReference
            End Get
            Set(ByVal value As String)
                _paymentBankReference = value
            End Set
        End Property

        Public Property PaymentReference() As String
            Get
                Return _paymentReference
            End Get
            Set(ByVal value As String)
                _paymentReference = value
            End Set
        End Property

        Public Property PaymentType() As PaymentWithOrderTypeEnum
            Get
                Return _paymentType
            End Get
            Set(ByVal value As PaymentWithOrderTypeEnum)
                _paymentType = value
            End Set
        End Property

        ''' <summary>
        ''' Stored apart from TotalGrossValue and PaymentWithOrder. Nothing compares the payment
        ''' amount with the order totals or clears it when PaymentWithOrder is False.
        ''' </summary>
        Public Property PaymentValue() As Decimal
            Get
                Return _paymentValue
            End Get
            Set(ByVal value As Decimal)
                _paymentValue = value
            End Set
        End Property
    End Class
End Namespace
