Namespace Collections
    ''' <summary>
    ''' Plain list of warnings with no added behaviour, kept in insertion order.
    ''' </summary>
    Public Class WarningCollection
        Inherits System.Collections.Generic.List(Of Warnings.Warning)

    End Class
End Namespace
