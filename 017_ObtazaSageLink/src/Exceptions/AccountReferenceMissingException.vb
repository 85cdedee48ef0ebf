' Defines two SageException subclasses whose Message is overridden instead of being passed to the
' base constructor. The first returns a fixed sentence. The second builds its text from a field
' name and the message of an exception the caller wraps.
Namespace Exceptions
Public Class AccountReferenceMissingException
	Inherits SageException

#Region " Constructors "
	Public Sub New()
		MyBase.new()
	End Sub

#End Region 'Constructors

	Public Overrides ReadOnly Property Message() As String
		Get
			Return "The Account Reference Number is Missing"
		End Get
	End Property
End Class

Public Class InvalidCustomFieldsException
    Inherits SageException

#Region " Private Members "
    Private _fieldName As String
    Private _ex As Exception
#End Region

    Public Sub New(ByVal ex As Exception, ByVal fieldName As String)
        _ex = ex
        _fieldName = fieldName
    End Sub

    Public Overrides ReadOnly Property Message() As String
        Get
            ' vbCrLf fills {1} after the quoted field name and again after the error text, so the
            ' message reads as two lines, with the second one indented.
            Return String.Format("Error occured while updateing custom field '{0}'{1}" + _
            "         Error: {2}{1}", _fieldName, vbCrLf, _ex.Message)
        End Get
    End Property

End Class

End Namespace
