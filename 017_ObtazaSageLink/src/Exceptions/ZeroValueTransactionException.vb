' Message text is fixed once, at construction, rather than built on each read.
Namespace Exceptions
Public Class ZeroValueTransactionException
    Inherits SageException

#Region " Private Members "
    Private _message As String = String.Empty
#End Region

    Public Sub New()
        _message = "Zero value credit note/invoice is not allowed when the property AllowZeroValueTransaction set to False."
    End Sub

    ''' <summary>
    ''' The reference follows "Reference:" with no space, so "INV1" ends the text as
    ''' "Reference:INV1".
    ''' </summary>
    Public Sub New(ByVal reference As String)
        _message = String.Format("Zero value credit note/invoice is not allowed when the property AllowZeroValueTransaction set to False. Reference:{0}", reference)
    End Sub

    Public Overrides ReadOnly Property Message() As String
        Get
            Return _message
        End Get
    End Property
End Class
End Namespace
