' Reports a search that matched more than one record. It keeps the matches, untyped, as ResultSet
' and names the record kind, the searched value and the field in its message.
Namespace Exceptions
Public Class MultipleSearchResultException
    Inherits SageException

#Region " Private Members "
    Private _searchFieldName As String
    Private _value As Object
    Private _description As String
    Private _results As Object
#End Region

#Region " Public Properties "
	Public ReadOnly Property ResultSet() As Object
		Get
			Return _results
		End Get
	End Property


#End Region

	Public Sub New(ByVal fieldName As String, ByVal description As String, ByVal value As Object, ByVal results As Object)
        _results = results
		_searchFieldName = fieldName
        _description = description
        _value = value
    End Sub
    
    Public Overrides ReadOnly Property Message() As String
        Get
            ' The value is rendered with ToString, so ("AccountRef", "customer", "ABC", results)
            ' gives "Multiple customer records were found when searching for value ABC in field
            ' AccountRef".
            Return String.Format("Multiple {0} records were found when searching for value {1} in field {2}", _
            _description, _value.ToString(), _searchFieldName)
        End Get
    End Property
End Class
End Namespace
