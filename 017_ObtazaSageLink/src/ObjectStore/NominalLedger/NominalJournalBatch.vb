Namespace ObjectStore.NominalLedger

#Region "Nominal Journal"
#Region "Nominal Journal Batch Details"
    ''' <summary>
    ''' This holds batch-level header values for a journal. Unlike the line records, it does not
    ''' inherit DataRecord. All three values have defaults, so a new instance can be used without
    ''' setting anything.
    ''' </summary>
    Public Class NominalJournalBatchDetails

        ''' <summary>
        ''' Denotes the journal batch reference to use in Sage 50
        ''' </summary>
        Private _batchReference As String = String.Empty

        ''' <summary>
        ''' Denotes the journal batch reference to use in Sage 50
        ''' </summary>
        Public Property BatchReference() As String
            Get
                Return _batchReference
            End Get
            Set(ByVal value As String)
                _batchReference = value
            End Set
        End Property

        ''' <summary>
        ''' Denotes the journal batch narrative to use in Sage 50
        ''' </summary>
        Private _batchNarrative As String = String.Empty

        ''' <summary>
        ''' Denotes the journal batch narrative to use in Sage 50
        ''' </summary>
        Public Property BatchNarrative() As String
            Get
                Return _batchNarrative
            End Get
            Set(ByVal value As String)
                _batchNarrative = value
            End Set
        End Property

        ''' <summary>
        ''' Denotes the batchdate.
        ''' </summary>
        Private _batchDate As DateTime = DateTime.Today

        ''' <summary>
        ''' Denotes the journal batch date
        ''' </summary>
        Public Property BatchDate() As DateTime
            Get
                ' The default comes from DateTime.Today when the object is built, not when the
                ' date is read. An instance kept past midnight still reports the day it was
                ' created. Any time of day set by a caller is dropped on read.
                Return _batchDate.Date
            End Get
            Set(ByVal value As DateTime)
                _batchDate = value
            End Set
        End Property

        Public Sub New()

        End Sub

    End Class
#End Region

#Region "Nominal Journal Batch Details Record"
    ''' <summary>
    ''' This is one journal line. NominalAccount, ReferenceNumber and SecondReference start as
    ''' Nothing, while CostCentre and Department start empty, so only those two can be read without
    ''' a Nothing check.
    ''' </summary>
    Public Class NominalJournalBatchRecord
        Inherits DataRecord

#Region "Transaction Number"
        ''' <summary>
        ''' Transaction date
        ''' </summary>
        Private _transactionDate As System.DateTime

        ''' <summary>
        ''' Transaction date
        ''' </summary>
        Public Property TransactionDate() As System.DateTime
            Get
                ' This returns midnight of the stored day. The time part is kept internally but
                ' never read back.
                Return _transactionDate.Date
            End Get
            Set(ByVal value As System.DateTime)
                _transactionDate = value
            End Set
        End Property
#End Region

#Region "Nominal Account"
        ''' <summary>
        ''' Nominal Account
        ''' </summary>
        Private _nominalAccount As String

        ''' <summary>
        ''' Nominal Account
        ''' </summary>
        Public Property NominalAccount() As String
            Get
                Return _nominalAccount
            End Get
            Set(ByVal value As String)
                _nominalAccount = value
            End Set
        End Property
#End Region

#Region "Cost Centre"
        ''' <summary>
        ''' Cost Centre
        ''' </summary>
        Private _costCentre As String = String.Empty

        ''' <summary>
        ''' Cost Centre
        ''' </summary>
        Public Property CostCentre() As String
            Get
                Return _costCentre
            End Get
            Set(ByVal value As String)
                _costCentre = value
            End Set
        End Property
#End Region

#Region "Department"
        ''' <summary>
        ''' Department
        ''' </summary>
        Private _department As String = String.Empty

        ''' <summary>
        ''' Department
        ''' </summary>
        Public Property Department() As String
            Get
                Return _department
            End Get
            Set(ByVal value As String)
                _department = value
            End Set
        End Property
#End Region

#Region "Reference Number"
        ''' <summary>
        ''' Reference Number
        ''' </summary>
        Private _referenceNumber As String

        ''' <summary>
        ''' Reference Number
        ''' </summary>
        Public Property ReferenceNumber() As String
            Get
                Return _referenceNumber
            End Get
            Set(ByVal value As String)
                _referenceNumber = value
            End Set
        End Property
#End Region

#Region "Second Reference"
        ''' <summary>
        ''' Second Reference Number
        ''' </summary>
        Private _secondReference As String

        ''' <summary>
        ''' Second Reference Number
        ''' </summary>
        Public Property SecondReference() As String
            Get
                Return _secondReference
            End Get
            Set(ByVal value As String)
                _secondReference = value
            End Set
        End Property
#End Region


#Region "Goods Value"
        ''' <summary>
        ''' Goods Value
        ''' </summary>
        Private _goodsValue As Decimal

        ''' <summary>
        ''' Goods Value
        ''' </summary>
        Public Property GoodsValue() As Decimal
            Get
                Return _goodsValue
            End Get
            Set(ByVal value As Decimal)
                ' The goods value is stored as given, with no sign check. Any debit or credit
                ' convention is left to the caller.
                _goodsValue = value
            End Set
        End Property
#End Region

#Region "Constructors"
        Sub New()

        End Sub
#End Region
    End Class
#End Region
#End Region

End Namespace
