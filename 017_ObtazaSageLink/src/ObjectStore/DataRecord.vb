Imports Obtaza.SageLink.Collections

Namespace ObjectStore

    ''' <summary>
    ''' Base of every record passed to the Sage services. It carries the record's number in its
    ''' batch, the errors and warnings found while validating or posting it, and any custom fields
    ''' the caller attaches.
    ''' </summary>
    Public Class DataRecord

        Private _recordNumber As Integer
        Private _exceptions As New SageExceptionCollection
        Private _warnings As New WarningCollection
        Private _customFields As New CustomFieldCollection

        ''' <summary>
        ''' Set by DataRecordCollection.Add to the record's 1-based position in the batch.
        ''' </summary>
        Public Property RecordNumber() As Integer
            Get
                Return _recordNumber
            End Get
            Set(ByVal value As Integer)
                _recordNumber = value
            End Set
        End Property

        Public ReadOnly Property HasErrors() As Boolean
            Get
                Return _exceptions.Count > 0
            End Get
        End Property

        Public ReadOnly Property HasWarnings() As Boolean
            Get
                Return _warnings.Count > 0
            End Get
        End Property

        Public ReadOnly Property Exceptions() As SageExceptionCollection
            Get
                Return _exceptions
            End Get
        End Property

        Public ReadOnly Property Warnings() As WarningCollection
            Get
                Return _warnings
            End Get
        End Property

        Public ReadOnly Property CustomFields() As CustomFieldCollection
            Get
                Return _customFields
            End Get
        End Property

        ''' <summary>
        ''' The messages of the record's exceptions, one per line; empty when it has none.
        ''' </summary>
        Public Function GetExceptions() As String
            Return _exceptions.ToString
        End Function

    End Class

End Namespace
