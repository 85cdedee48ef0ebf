' Reports that the licence for the given module code has expired. The code is quoted inside a
' fixed message that asks the user to contact support for a new key.
Imports Obtaza.SageLink.Exceptions

Namespace Exceptions
Public NotInheritable Class ModuleLicenseExpiredException
  Inherits SageException

#Region " Private Members "

  Private _moduleCode As String

#End Region

#Region " Constructors "

  Public Sub New( ByVal moduleCode As String )
    MyBase.New( )
    _moduleCode = moduleCode
  End Sub

#End Region 'Constructors

  Public Overrides ReadOnly Property Message( ) As String
    Get
      Return String.Format( "Current license for module '{0}' has expired. Please contact obtaza support for a new license key", _moduleCode ) 
    End Get
  End Property

End Class
End Namespace
