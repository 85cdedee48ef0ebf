' Keeps order and return headers in a DataRecordCollection. It rejects a second header with the
' same non-empty order number, and numbers each header by its position as it is added.
Imports Obtaza.SageLink.Collections

Namespace ObjectStore.SalesOrderProcesing
    Public Class OrderCollection
        Inherits DataRecordCollection

        Public Sub New()
            MyBase.New()

        End Sub


        Public Overloads Sub Add(ByVal item As OrderReturnHeaderRecordBase)
            ' Duplicate orders not allowed
            If Not String.IsNullOrEmpty(item.OrderNumber) AndAlso Not GetOrder(item.OrderNumber) Is Nothing Then
                Throw New Exception(String.Format("OrderNumber '{0}' already exists in this collection", item.OrderNumber))
            End If
            'Only OrderReturnHeaderRecordBase can be added. Abstract OrderHeaderBase class allows to use strongly-typed 
            'classes, like ProformaHeaderRecord
            MyBase.Add(item)
            ' Count already includes the new item, so RecordNumber is one-based: the third header
            ' added gets 3.
            item.RecordNumber = Count
        End Sub


        Public Function GetOrder(ByVal orderNo As String) As OrderReturnHeaderRecordBase
            ' Casts every element to OrderReturnHeaderRecordBase while scanning. It returns the
            ' first match, or Nothing.
            For Each order As OrderReturnHeaderRecordBase In Me
                If order.OrderNumber = orderNo Then
                    Return order
                End If
            Next
            Return Nothing
        End Function
    End Class
End Namespace
