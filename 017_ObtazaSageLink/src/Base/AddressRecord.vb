Namespace Base

    ''' <summary>
    ''' Base of the order's delivery and invoice address records.
    ''' </summary>
    Public Class AddressRecord
        Inherits ObjectStore.DataRecord

    End Class

End Namespace
