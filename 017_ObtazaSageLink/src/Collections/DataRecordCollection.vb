Namespace Collections
    Public Class DataRecordCollection
        Inherits Global.System.Collections.Generic.List(Of ObjectStore.DataRecord)

        ''' <summary>
        ''' Numbers records from 1 in insertion order, so the third Add sets RecordNumber to 3. Only
        ''' this method assigns numbers. Insert, AddRange or a call through a List(Of DataRecord)
        ''' reference skip it, and Remove does not renumber.
        ''' </summary>
        Public Sub Add(ByVal item As ObjectStore.DataRecord)
            MyBase.Add(item)
            item.RecordNumber = Me.Count
        End Sub

        ''' <summary>
        ''' Gives False for an empty collection, or when no record has errors, because a getter that
        ''' ends without Return yields the default value.
        ''' </summary>
        Public ReadOnly Property HasErrors() As Boolean
            Get
                For Each dr As ObjectStore.DataRecord In Me
                    If dr.HasErrors Then Return True
                Next
            End Get
        End Property

        Public ReadOnly Property HasWarnings() As Boolean
            Get
                For Each dr As ObjectStore.DataRecord In Me
                    If dr.HasWarnings Then Return True
                Next
            End Get
        End Property

        Public ReadOnly Property ErrorCount() As Integer
            Get
                Dim count As Integer = 0
                For Each dr As ObjectStore.DataRecord In Me
                    If dr.HasErrors Then count += 1
                Next
                Return count
            End Get
        End Property

        Public Function GetExceptions() As String
            Dim sb As New Text.StringBuilder
            For Each dr As ObjectStore.DataRecord In Me
                If Not String.IsNullOrEmpty(dr.Exceptions.ToString) Then
                    sb.AppendLine(dr.Exceptions.ToString)
                End If
            Next
            Return sb.ToString
        End Function
    End Class
End Namespace
