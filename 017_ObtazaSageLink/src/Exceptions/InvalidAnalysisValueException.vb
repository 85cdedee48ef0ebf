' Reports an analysis value that could not be found in Sage, echoing the value in quotes.
Namespace Exceptions

Public Class InvalidAnalysisValueException
    Inherits SageException

#Region " Private Members "
    Private _analysisValue As String
#End Region

    Public Sub New(ByVal value As String)
        _analysisValue = value
    End Sub


    Public Overrides ReadOnly Property Message() As String
        Get
            Return String.Format("Specified analysis value '{0}' could not be found in Sage", _analysisValue)
        End Get
    End Property
End Class
End Namespace
