' Holds a tax code with its rate and description as plain fields on a DataRecord subclass, with
' nothing computed or checked.
Imports Obtaza.SageLink.ObjectStore.NominalLedger

Namespace ObjectStore.NominalLedger

    ''' <summary>
    ''' Tax code object
    ''' </summary>
    Public Class TaxCodeRecord
        Inherits DataRecord

        ''' <summary>
        ''' The code and description start as Nothing because the empty constructor sets neither.
        ''' </summary>
        Private _taxCode As String
        ''' <summary>
        ''' The rate is a Decimal kept exactly as assigned, with no range check or scaling, so its
        ''' units are whatever the caller supplies, and it reads 0 until set.
        ''' </summary>
        Private _taxRate As Decimal
        Private _description As String

        Public Sub New()
        End Sub

#Region "Properties"
#Region "Tax Code"
        ''' <summary>
        ''' Tax code record reference
        ''' </summary>
        Public Property Code() As String
            Get
                Return _taxCode
            End Get
            Set(ByVal value As String)
                _taxCode = value
            End Set
        End Property

        ''' <summary>
        ''' Tax code rate
        ''' </summary>
        Public Property Rate() As Decimal
            Get
                Return _taxRate
            End Get
            Set(ByVal value As Decimal)
                _taxRate = value
            End Set
        End Property


        ''' <summary>
        ''' Tax code Description
        ''' </summary>
        Public Property Description() As String
            Get
                Return _description
            End Get
            Set(ByVal value As String)
                _description = value
            End Set
        End Property
#End Region
#End Region

    End Class
End Namespace
