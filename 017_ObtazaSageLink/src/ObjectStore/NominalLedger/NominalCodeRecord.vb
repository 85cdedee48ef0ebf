' Holds a nominal code's reference and name as two string fields on a DataRecord subclass, with no
' validation or derived values.
Imports Obtaza.SageLink.ObjectStore.NominalLedger

Namespace ObjectStore.NominalLedger

    ''' <summary>
    ''' Nominal Code object
    ''' </summary>
    ''' <remarks></remarks>
    Public Class NominalCodeRecord
        Inherits DataRecord

        ''' <summary>
        ''' Both fields start as Nothing because the empty constructor assigns neither, so callers
        ''' that concatenate or compare these values must allow for Nothing.
        ''' </summary>
        Private _reference As String
        Private _name As String

        Public Sub New()
        End Sub

#Region "Properties"
#Region "Nominal Code"
        ''' <summary>
        ''' Nominal Code record reference
        ''' </summary>
        Public Property Reference() As String
            Get
                Return _reference
            End Get
            Set(ByVal value As String)
                _reference = value
            End Set
        End Property

        ''' <summary>
        ''' Nominal Code record name
        ''' </summary>
        Public Property Name() As String
            Get
                Return _name
            End Get
            Set(ByVal value As String)
                _name = value
            End Set
        End Property

#End Region
#End Region

    End Class
End Namespace
