' Reports a search that matched no record. The message names the record kind, the searched value
' and the field.
Namespace Exceptions
Public Class NoSearchResultException
    Inherits SageException

#Region " Private Members "
    Private _searchFieldName As String
    Private _value As Object
    Private _description As String
#End Region

	Public Sub New(ByVal searchFieldName As String, ByVal description As String, ByVal value As Object)
        _searchFieldName = searchFieldName
        _value = value
        _description = description
    End Sub


    Public Overrides ReadOnly Property Message() As String
        Get
            ' The value is an Object rendered with ToString. For example, a description of
            ' "supplier" and a value of 7 give "No supplier records found when searching for value
            ' 7...".
            Return String.Format("No {0} records found when searching for value {1} in field {2}", _description, _value.ToString(), _searchFieldName)
        End Get
    End Property

End Class
End Namespace
