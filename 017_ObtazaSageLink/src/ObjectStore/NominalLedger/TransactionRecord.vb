Imports Obtaza.SageLink.ObjectStore.NominalLedger
Imports Obtaza.SageLink.Collections

Namespace ObjectStore.NominalLedger

#Region "Nominal Ledger"
#Region "Transaction Record"
    ''' <summary>
    ''' Nominal Transaction Record Object
    ''' </summary>
    ''' <remarks></remarks>
    Public Class TransactionRecord
        Inherits DataRecord

#Region "Properties"
#Region "Nominal Analysis"
        ''' <summary>
        ''' Denotes the Nominal Analysis Code list
        ''' </summary>
        Private _nominalAnaysis As New DataRecordCollection

        ''' <summary>
        ''' Denotes the Nominal Analysis Code list
        ''' </summary>
        Public Property NominalAnalysis() As DataRecordCollection
            Get
                ' The list is created with the record, so it is empty rather than Nothing until
                ' the setter is used. If Nothing is assigned through the setter, Nothing is what
                ' gets returned.
                Return _nominalAnaysis
            End Get
            Set(ByVal value As DataRecordCollection)
                ' Replacing the list swaps the reference. Anyone still holding the old collection
                ' keeps adding to a list this record no longer exposes.
                _nominalAnaysis = value
            End Set
        End Property
#End Region

#Region "Transaction Type"
        ''' <summary>
        ''' Type of transaction
        ''' </summary>
        Private _transactionType As TransactionTypeEnum

        ''' <summary>
        ''' Type of transaction
        ''' </summary>
        Public Property TransactionType() As TransactionTypeEnum
            Get
                Return _transactionType
            End Get
            Set(ByVal value As TransactionTypeEnum)
                _transactionType = value
            End Set
        End Property
#End Region

        ''' <summary>
        ''' Transaction date
        ''' </summary>
        Private _transactionDate As System.DateTime

        ''' <summary>
        ''' Transaction date
        ''' </summary>
        Public Property TransactionDate() As System.DateTime
            Get
                ' Only the date part is returned, although the full value is stored. A value set
                ' at 14:30 reads back as midnight of the same day.
                Return _transactionDate.Date
            End Get
            Set(ByVal value As System.DateTime)
                _transactionDate = value
            End Set
        End Property

        ''' <summary>
        ''' Bank Reference
        ''' </summary>
        Private _bankReference As String

        ''' <summary>
        ''' Bank Reference
        ''' </summary>
        Public Property BankReference() As String
            Get
                Return _bankReference
            End Get
            Set(ByVal value As String)
                _bankReference = value
            End Set
        End Property

        ''' <summary>
        ''' Cheque Number
        ''' </summary>
        Private _chequeNumber As String

        ''' <summary>
        ''' Cheque Number
        ''' </summary>
        Public Property ChequeNumber() As String
            Get
                Return _chequeNumber
            End Get
            Set(ByVal value As String)
                _chequeNumber = value
            End Set
        End Property

        ''' <summary>
        ''' Second Reference
        ''' </summary>
        Private _secondReference As String

        ''' <summary>
        ''' Second Reference
        ''' </summary>
        Public Property SecondReference() As String
            Get
                Return _secondReference
            End Get
            Set(ByVal value As String)
                _secondReference = value
            End Set
        End Property

        ''' <summary>
        ''' Narrative
        ''' </summary>
        Private _narrative As String

        ''' <summary>
        ''' Narrative
        ''' </summary>
        Public Property Narrative() As String
            Get
                Return _narrative
            End Get
            Set(ByVal value As String)
                _narrative = value
            End Set
        End Property

        ''' <summary>
        ''' Exchange Rate
        ''' </summary>
        Private _exchangeRate As Decimal

        ''' <summary>
        ''' Exchange Rate
        ''' </summary>
        Public Property ExchangeRate() As Decimal
            Get
                ' This starts at zero and is stored without any check. Nothing here uses it to
                ' convert values.
                Return _exchangeRate
            End Get
            Set(ByVal value As Decimal)
                _exchangeRate = value
            End Set
        End Property

        ''' <summary>
        ''' Returned URN
        ''' </summary>
        Private _returnedURN As Long

        ''' <summary>
        ''' Returned URN
        ''' </summary>
        Public Property ReturnedURN() As Long
            Get
                ' This is zero until assigned. The record never sets it itself.
                Return _returnedURN
            End Get
            Set(ByVal value As Long)
                _returnedURN = value
            End Set
        End Property

        ''' <summary>
        ''' All strings start as Nothing, and TransactionType starts at its default value.
        ''' </summary>
        Public Sub New()

        End Sub
#End Region

    End Class
#End Region
#End Region

End Namespace
