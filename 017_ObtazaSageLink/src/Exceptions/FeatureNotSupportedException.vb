' Carries a feature name and reports it, in quotes, as unavailable for the current Sage version.
Namespace Exceptions
Public Class FeatureNotSupportedException
    Inherits SageException

#Region " Private Members "
    Private _feature As String
#End Region

    Public Sub New(ByVal feature As String)
        _feature = feature
    End Sub


    Public Overrides ReadOnly Property Message() As String
        Get
            Return String.Format("Feature '{0}' is not available for this version of sage", _feature)
        End Get
    End Property
End Class
End Namespace
