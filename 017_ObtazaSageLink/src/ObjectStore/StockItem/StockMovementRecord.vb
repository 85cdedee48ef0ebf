' Describes a single stock movement as settable properties over DataRecord. It records the item,
' its warehouse and bin, the quantity, the direction, the unit price and three reference strings.
' Every property stores and returns its value unchanged with no validation. Quantity and price are
' Double here, unlike the Decimal amounts in the order and transaction records.
Imports Obtaza.CodeBase
Imports Obtaza.SageLink.Base
Imports System

Namespace ObjectStore.StockItem

    Public Class StockMovementRecord
        Inherits DataRecord

        Private _activityDate As Date
        Private _itemCode As String
        Private _warehouseName As String
        Private _binName As String
        ''' <summary>
        ''' Quantity is held apart from MovementDirection, and the record does not tie the sign of
        ''' one to the other.
        ''' </summary>
        Private _movementQuantity As Double
        Private _movementDirection As StockMovementDirectionEnum
        Private _unitSellingPrice As Double
        Private _transactionReference As String
        Private _secondReference As String
        Private _sourceAreaReference As String
       
        ''' <summary>
        ''' All strings start as Nothing, the date as Date.MinValue and the numbers as zero.
        ''' </summary>
        Public Sub New()

        End Sub


        Public Property ActivityDate() As Date
            Get
                Return _activityDate
            End Get
            Set(ByVal value As Date)
                _activityDate = value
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

        Public Property Warehouse() As String
            Get
                Return _warehouseName
            End Get
            Set(ByVal value As String)
                _warehouseName = value
            End Set
        End Property

        Public Property BinName() As String
            Get
                Return _binName
            End Get
            Set(ByVal value As String)
                _binName = value
            End Set
        End Property

        Public Property Quantity() As Double
            Get
                Return _movementQuantity
            End Get
            Set(ByVal value As Double)
                _movementQuantity = value
            End Set
        End Property

        Public Property MovementDirection() As StockMovementDirectionEnum
            Get
                Return _movementDirection
            End Get
            Set(ByVal value As StockMovementDirectionEnum)
                _movementDirection = value
            End Set
        End Property

        Public Property UnitSellingPrice() As Double
            Get
                Return _unitSellingPrice
            End Get
            Set(ByVal value As Double)
                _unitSellingPrice = value
            End Set
        End Property

        ''' <summary>
        ''' The public name Reference maps to _transactionReference, just as Warehouse maps to
        ''' _warehouseName.
        ''' </summary>
        Public Property Reference() As String
            Get
                Return _transactionReference
            End Get
            Set(ByVal value As String)
                _transactionReference = value
            End Set
        End Property

        Public Property SecondReference() As String
            Get
                Return _secondReference
            End Get
            Set(ByVal value As String)
                _secondReference = value
            End Set
        End Property

        Public Property SourceAreaReference() As String
            Get
                Return _sourceAreaReference
            End Get
            Set(ByVal value As String)
                _sourceAreaReference = value
            End Set
        End Property

    End Class

End Namespace
