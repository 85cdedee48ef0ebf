' Holds one department's number, reference and name as plain string fields on a DataRecord
' subclass, with nothing computed or checked.
Imports Obtaza.SageLink.ObjectStore.NominalLedger

Namespace ObjectStore.NominalLedger

    ''' <summary>
    ''' Department code object
    ''' </summary>
    Public Class DepartmentCodeRecord
        Inherits DataRecord

        ''' <summary>
        ''' None of these fields is given a starting value, and the empty constructor sets none of
        ''' them, so each property reads Nothing until it is assigned.
        ''' </summary>
        Private _number As String
        Private _reference As String
        Private _name As String

        Public Sub New()

        End Sub

#Region "Properties"
#Region "department"
        ''' <summary>
        ''' Number is stored as text, so leading zeros and non-numeric codes pass through unchanged.
        ''' </summary>
        Public Property Number() As String
            Get
                Return _number
            End Get
            Set(ByVal value As String)
                _number = value
            End Set
        End Property

        ''' <summary>
        ''' Department code Reference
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
        ''' Department code Name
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
