' Two stock movement directions, goods in and goods out, numbered from 1.
Imports System

Namespace ObjectStore.StockItem

    Public Enum StockMovementDirectionEnum

        GoodsIn = 1
        GoodsOut = 2

    End Enum
End Namespace
