' Describes one line of a sales order or return as settable properties over DataRecord: item,
' quantity, prices, line values, tax, analysis codes, delivery dates and comment text. Nothing is
' computed between the fields. Net, tax, gross and total values, unit price and quantity are each
' stored as given, so whoever fills the record must keep them consistent. The only read-time
' transformation is on the two delivery dates, whose getters drop the time of day.
Imports Obtaza.SageLink.Base
Imports Obtaza.CodeBase
Imports System

Namespace ObjectStore.SalesOrderProcesing

    ''' <summary>
    ''' Line item record. ItemType says what kind of line it is, but no property here checks that
    ''' the other fields suit that type.
    ''' </summary>
    Public Class OrderLineItemRecord
        Inherits DataRecord

        Private _itemType As OrderLineTypeEnum
        ''' <summary>
        ''' Only ItemDescription, NominalCode and SellingUnitName start as String.Empty. The other
        ''' string fields, including ItemCode, Warehouse, TaxCode and the comment lines, stay
        ''' Nothing until assigned.
        ''' </summary>
        Private _itemCode As String
        Private _itemDescription As String = String.Empty
        ''' <summary>
        ''' Backs LineQuantity. Field and property names also differ for _unitPrice/UnitSellingPrice
        ''' and _lineUnits/LineUnitsOfSale.
        ''' </summary>
        Private _itemQuantity As Decimal
        ''' <summary>
        ''' Four independent line amounts with no recalculation between them: setting LineNetValue
        ''' does not update LineGrossValue, LineTaxValue or LineTotalValue.
        ''' </summary>
        Private _lineTotalValue As Decimal
        Private _lineNetValue As Decimal
        Private _lineGrossValue As Decimal
        Private _lineTaxValue As Decimal
        Private _warehouse As String
        Private _unitPrice As Decimal
        Private _printSequenceNumber As Integer
        Private _nominalCode As String = String.Empty
        Private _costCentre As String
        Private _department As String
        ''' <summary>
        ''' TaxRate and TaxCode are stored separately and never checked against each other.
        ''' </summary>
        Private _taxRate As Decimal
        Private _taxCode As String
        ''' <summary>
        ''' False by default. The record only carries this flag and does no tax calculation itself.
        ''' </summary>
        Private _taxCalculationRequired As Boolean = False
        ''' <summary>
        ''' Both delivery dates store whatever time of day is assigned, but their getters return
        ''' only the date part.
        ''' </summary>
        Private _requestedDeliveryDate As Date
        Private _promisedDeliveryDate As Date
        Private _sellingUnitName As String = String.Empty
        Private _commentLine1 As String
        Private _commentLine2 As String
        Private _lineInfo As String
        Private _lineUnits As String

        Public Property ItemType() As OrderLineTypeEnum
            Get
                Return _itemType
            End Get
            Set(ByVal value As OrderLineTypeEnum)
                _itemType = value
            End Set
        End Property

        Public Property ItemCode() As String
            Get
                Return _itemCode
            End Get
            Set(ByVal value As String)
                _itemCode = value
            End Set
        End Property

        Public Property ItemDescription() As String
            Get
                Return _itemDescription
            End Get
            Set(ByVal value As String)
                _itemDescription = value
            End Set
        End Property

        Public Property LineQuantity() As Decimal
            Get
                Return _itemQuantity
            End Get
            Set(ByVal value As Decimal)
                _itemQuantity = value
            End Set
        End Property

        Public Property LineTotalValue() As Decimal
            Get
                Return _lineTotalValue
            End Get
            Set(ByVal value As Decimal)
                _lineTotalValue = value
            End Set
        End Property

        Public Property LineNetValue() As Decimal
            Get
                Return _lineNetValue
            End Get
            Set(ByVal value As Decimal)
                _lineNetValue = value
            End Set
        End Property

        Public Property LineGrossValue() As Decimal
            Get
                Return _lineGrossValue
            End Get
            Set(ByVal value As Decimal)
                _lineGrossValue = value
            End Set
        End Property

        Public Property LineTaxValue() As Decimal
            Get
                Return _lineTaxValue
            End Get
            Set(ByVal value As Decimal)
                _lineTaxValue = value
            End Set
        End Property

        Public Property Warehouse() As String
            Get
                Return _warehouse
            End Get
            Set(ByVal value As String)
                _warehouse = value
            End Set
        End Property

        Public Property UnitSellingPrice() As Decimal
            Get
                Return _unitPrice
            End Get
            Set(ByVal value As Decimal)
                _unitPrice = value
            End Set
        End Property

        ''' <summary>
        ''' Stored as given. This record neither assigns sequence numbers nor checks that they are
        ''' unique across lines.
        ''' </summary>
        Public Property PrintSequenceNumber() As Integer
            Get
                Return _printSequenceNumber
            End Get
            Set(ByVal value As Integer)
                _printSequenceNumber = value
            End Set
        End Property

        Public Property NominalCode() As String
            Get
                Return _nominalCode
            End Get
            Set(ByVal value As String)
                _nominalCode = value
            End Set
        End Property

        Public Property CostCentre() As String
            Get
                Return _costCentre
            End Get
            Set(ByVal value As String)
                _costCentre = value
            End Set
        End Property

        Public Property Department() As String
            Get
                Return _department
            End Get
            Set(ByVal value As String)
                _department = value
            End Set
        End Property

        Public Property TaxRate() As Decimal
            Get
                Return _taxRate
            End Get
            Set(ByVal value As Decimal)
                _taxRate = value
            End Set
        End Property

        Public Property TaxCode() As String
            Get
                Return _taxCode
            End Get
            Set(ByVal value As String)
                _taxCode = value
            End Set
        End Property

        Public Property TaxCalculationRequired() As Boolean
            Get
                Return _taxCalculationRequired
            End Get
            Set(ByVal value As Boolean)
                _taxCalculationRequired = value
            End Set
        End Property

        Public Property RequestedDeliveryDate() As Date
            Get
                ' Truncates to midnight: a value assigned with a time of 14:30 reads back as 00:00
                ' of the same day. An unassigned field reads as Date.MinValue.
                Return _requestedDeliveryDate.Date
            End Get
            Set(ByVal value As Date)
                _requestedDeliveryDate = value
            End Set
        End Property

        Public Property PromisedDeliveryDate() As Date
            Get
                ' Same truncation as RequestedDeliveryDate. The stored value keeps its time; only
                ' the returned copy loses it.
                Return _promisedDeliveryDate.Date
            End Get
            Set(ByVal value As Date)
                _promisedDeliveryDate = value
            End Set
        End Property

        Public Property SellingUnitName() As String
            Get
                Return _sellingUnitName
            End Get
            Set(ByVal Value As String)
                _sellingUnitName = Value
            End Set
        End Property

        Public Property CommentLine1() As String
            Get
                Return _commentLine1
            End Get
            Set(ByVal value As String)
                _commentLine1 = value
            End Set
        End Property

        Public Property CommentLine2() As String
            Get
                Return _commentLine2
            End Get
            Set(ByVal value As String)
                _commentLine2 = value
            End Set
        End Property

        Public Property LineInfo() As String
            Get
                Return _lineInfo
            End Get
            Set(ByVal value As String)
                _lineInfo = value
            End Set
        End Property

        ''' <summary>
        ''' Backed by _lineUnits. It is held apart from SellingUnitName, and neither is derived from
        ''' the other.
        ''' </summary>
        Public Property LineUnitsOfSale() As String
            Get
                Return _lineUnits
            End Get
            Set(ByVal value As String)
                _lineUnits = value
            End Set
        End Property

    End Class

End Namespace
