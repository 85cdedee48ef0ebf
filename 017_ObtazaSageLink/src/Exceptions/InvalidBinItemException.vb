' Reports either a warehouse that was not found or a bin item not set up for a warehouse. Which
' message is used depends on whether a bin item name was given.
Namespace Exceptions

Public Class InvalidBinItemException
    Inherits SageException

#Region " Private Members "
    Private _warehouseName As String
    Private _binItemName As String
#End Region

    Public Sub New(ByVal warehouseName As String, ByVal binItemName As String)
        _warehouseName = warehouseName
        _binItemName = binItemName
    End Sub


    Public Overrides ReadOnly Property Message() As String
        Get
            ' An empty bin name selects the warehouse message; ("Main", "") gives "Specified
            ' warehouse not found: Main". Nothing also equals String.Empty under VB string
            ' comparison.
            If _binItemName = String.Empty Then
                Return String.Format("Specified warehouse not found: {0}", _warehouseName)
            Else
                Return String.Format("Specified bin item '{0}' is not setup for warehouse: {1}", _binItemName, _warehouseName)
            End If
        End Get
    End Property
End Class
End Namespace
