' Holds one analysis line of a nominal payment or receipt as plain fields on a DataRecord
' subclass. Only the date getter changes what it returns: it drops the time of day. Cost centre
' and department start as empty strings, while the account, reference and narrative start as
' Nothing, so callers must check those three before use.
Namespace ObjectStore.NominalLedger

    ''' <summary>
    ''' No constructor is declared, so the compiler supplies a parameterless one and each field
    ''' keeps its initialiser or type default.
    ''' </summary>
    Public Class NominalPaymentReceiptAnalysisRecord
        Inherits DataRecord

#Region "Necessary Properties/Variables"

        ''' <summary>
        ''' Transaction date
        ''' </summary>
        Private _transactionDate As System.DateTime

        ''' <summary>
        ''' Transaction date
        ''' </summary>
        Public Property TransactionDate() As System.DateTime
            Get
                ' Returns only the date part, so a value set at 14:30 on a day reads back as
                ' midnight of that day, while the stored field keeps the time.
                Return _transactionDate.Date
            End Get
            Set(ByVal value As System.DateTime)
                _transactionDate = value
            End Set
        End Property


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

        ''' <summary>
        ''' Cost Centre
        ''' </summary>
        Private _costCentre As String = String.Empty

        ''' <summary>
        ''' Cost Centre
        ''' </summary>
        Public Property CostCentre() As String
            Get
                ' The String.Empty initialiser means an unset cost centre reads as empty, not
                ' Nothing.
                Return _costCentre
            End Get
            Set(ByVal value As String)
                _costCentre = value
            End Set
        End Property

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


        ''' <summary>
        ''' Reference Number
        ''' </summary>
        Private _referenceNumber As String

        ''' <summary>
        ''' Reference Number
        ''' </summary>
        Public Property ReferenceNumber() As String
            Get
                ' This field has no initialiser, so it stays Nothing until assigned.
                Return _referenceNumber
            End Get
            Set(ByVal value As String)
                _referenceNumber = value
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
        ''' Gross Value
        ''' </summary>
        Private _grossValue As Decimal

        ''' <summary>
        ''' Gross Value
        ''' </summary>
        Public Property GrossValue() As Decimal
            Get
                ' As a Decimal this reads 0 when never set, and any sign is stored exactly as
                ' given, with no check.
                Return _grossValue
            End Get
            Set(ByVal value As Decimal)
                _grossValue = value
            End Set
        End Property

#End Region

    End Class
End Namespace
