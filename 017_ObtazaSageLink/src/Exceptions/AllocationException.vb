' Signals that an allocation value is greater than the outstanding value. The exception keeps the
' AllocationRecord involved and appends that record's ToString text to a fixed sentence.
Imports Obtaza.SageLink.ObjectStore.SalesLedger

Namespace Exceptions
'Raised if the allocation value is greater than the outstanding value 
Public NotInheritable Class AllocationException
    Inherits SageException
#Region " Private Members "

    Private _record As Obtaza.SageLink.ObjectStore.SalesLedger.AllocationRecord

#End Region

#Region " Constructors "

    Public Sub New(ByVal record As AllocationRecord)
        MyBase.New()
        _record = record
    End Sub

#End Region 'Constructors

    Public Overrides ReadOnly Property Message() As String

        Get
            ' The record text follows the period with no separator, so the record's own ToString
            ' output is the only detail shown.
            Return String.Format("Allocation value specified is greater than outstanding value.{0}", _record.ToString)
        End Get
    End Property

End Class
End Namespace
