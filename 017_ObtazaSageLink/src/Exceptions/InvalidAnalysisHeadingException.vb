' Reports an analysis heading that could not be found in Sage, echoing the heading in quotes.
Namespace Exceptions

Public Class InvalidAnalysisHeadingException
    Inherits SageException

#Region " Private Members "
    Private _analysisHeading As String
#End Region

    Public Sub New(ByVal heading As String)
        _analysisHeading = heading
    End Sub


    Public Overrides ReadOnly Property Message() As String
        Get
            Return String.Format("Specified analysis heading '{0}' could not be found in Sage", _analysisHeading)
        End Get
    End Property
End Class
End Namespace
