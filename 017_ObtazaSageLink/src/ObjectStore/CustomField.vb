Namespace ObjectStore

    ''' <summary>
    ''' A caller's own name/value pair carried on a record, e.g. a narrative or the source object.
    ''' </summary>
    Public Class CustomField

        Private _fieldName As String
        Private _fieldValue As Object

        Public Sub New(ByVal fieldName As String, ByVal fieldValue As Object)
            _fieldName = fieldName
            _fieldValue = fieldValue
        End Sub

        Public ReadOnly Property FieldName() As String
            Get
                Return _fieldName
            End Get
        End Property

        Public ReadOnly Property FieldValue() As Object
            Get
                Return _fieldValue
            End Get
        End Property

    End Class

End Namespace
