' Holds a sales ledger transaction as a flat set of properties over DataRecord. Beside it are
' three smaller records: nominal analysis lines, tax analysis lines, and heading/value analysis
' codes. Almost every property reads and writes its own backing field with no validation, so
' callers fill the record and other code reads it back. The exception is the goods value: its
' getter switches to the base currency cheque value when IsBaseCurrencyPaymentReceipt is set. The
' ChequeValueInBaseCurrency setter also overwrites the stored goods value. The order in which
' these three properties are set therefore decides what GoodsValue returns.
Imports Obtaza.SageLink.Collections
Imports Obtaza.SageLink.Base
Imports Obtaza.CodeBase
Imports System

Namespace ObjectStore.SalesLedger

    ''' <summary>
    ''' Transaction header record. Both analysis collections are created with the instance, so a new
    ''' record has empty, non-null collections until a caller replaces them.
    ''' </summary>
    Public Class TransactionRecord
        Inherits DataRecord

        ''' <summary>
        ''' Backs NominalAnalysis. The setter stores whatever it is given, including Nothing, and
        ''' nothing re-creates the collection afterwards; VATAnalysis behaves the same way.
        ''' </summary>
        Private _nominalAnaysis As New DataRecordCollection
        Private _vatAnalysis As New DataRecordCollection
        Private _transactionDate As Date
        ''' <summary>
        ''' Unlike _transactionDate, which keeps the Date default, this field starts at
        ''' MyDateTime.MinValue. Code that tests for an unset due date should compare against that
        ''' value.
        ''' </summary>
        Private _dueDate As Date = MyDateTime.MinValue
        ''' <summary>
        ''' String fields start as String.Empty, so readers get an empty string unless a caller
        ''' explicitly assigns Nothing. Only TaxCode turns a stored Nothing back into an empty
        ''' string on read.
        ''' </summary>
        Private _customerAccountNumber As String = String.Empty
        Private _nominalCode As String = String.Empty
        Private _costCentre As String = String.Empty
        Private _department As String = String.Empty
        Private _transactionReference As String = String.Empty
        Private _secondReference As String = String.Empty
        ''' <summary>
        ''' Decimal amounts default to zero. The record never derives one amount from another, so
        ''' allocated, tax and goods values are consistent only if the caller sets them so.
        ''' </summary>
        Private _allocatedValue As Decimal
        Private _taxCode As String = String.Empty
        Private _taxValue As Decimal
        Private _bankReference As String = String.Empty
        Private _exchangeRate As Decimal
        Private _transactionType As TransactionTypeEnum
        Private _returnedURN As Long
        Private _goodsValue As Decimal
        ''' <summary>
        ''' Chooses which field GoodsValue reads from. It is False by default, so a new record
        ''' reports the plain goods value.
        ''' </summary>
        Private _isBaseCurrencyPaymentReceipt As Boolean = False
        Private _chequeValueInBaseCurrency As Decimal = 0
        Private _chequeValueInAccountCurrency As Decimal = 0

        Public Property NominalAnalysis() As DataRecordCollection
            Get
                Return _nominalAnaysis
            End Get
            Set(ByVal value As DataRecordCollection)
                _nominalAnaysis = value
            End Set
        End Property

        Public Property VATAnalysis() As DataRecordCollection
            Get
                Return _vatAnalysis
            End Get
            Set(ByVal value As DataRecordCollection)
                _vatAnalysis = value
            End Set
        End Property

        Public Property TransactionDate() As Date
            Get
                Return _transactionDate
            End Get
            Set(ByVal value As Date)
                _transactionDate = value
            End Set
        End Property

        Public Property DueDate() As Date
            Get
                Return _dueDate
            End Get
            Set(ByVal value As Date)
                _dueDate = value
            End Set
        End Property

        Public Property CustomerAccountNumber() As String
            Get
                Return _customerAccountNumber
            End Get
            Set(ByVal value As String)
                _customerAccountNumber = value
            End Set
        End Property


        Public Property NominalCode() As String
            Get
                Return _nominalCode
            End Get
            Set(ByVal value As String)
                _nominalCode = value
            End Set
        End Property

        Public Property CostCentre() As String
            Get
                Return _costCentre
                'Delete default cost centre value
            End Get
            Set(ByVal value As String)
                _costCentre = value
            End Set
        End Property

        Public Property Department() As String
            Get
                Return _department
            End Get
            Set(ByVal value As String)
                _department = value
            End Set
        End Property

        Public Property TransactionReference() As String
            Get
                Return _transactionReference
            End Get
            Set(ByVal value As String)
                _transactionReference = value
            End Set
        End Property

        Public Property SecondReference() As String
            Get
                Return _secondReference
            End Get
            Set(ByVal value As String)
                _secondReference = value
            End Set
        End Property

        Public Property AllocatedValue() As Decimal
            Get
                Return _allocatedValue
            End Get
            Set(ByVal value As Decimal)
                _allocatedValue = value
            End Set
        End Property

        Public Property TaxCode() As String
            Get
                ' Normalises a stored Nothing to String.Empty and writes the empty string back
                ' into the field. A caller that assigned Nothing through the setter still reads an
                ' empty string.
                If _taxCode Is Nothing Then _taxCode = String.Empty
                Return _taxCode
            End Get
            Set(ByVal value As String)
                _taxCode = value
            End Set
        End Property

        Public Property TaxValue() As Decimal
            Get
                Return _taxValue
            End Get
            Set(ByVal value As Decimal)
                _taxValue = value
            End Set
        End Property


        Public Property BankReference() As String
            Get
                Return _bankReference
            End Get
            Set(ByVal value As String)
                _bankReference = value
            End Set
        End Property

        Public Property ExchangeRate() As Decimal
            Get
                Return _exchangeRate
            End Get
            Set(ByVal value As Decimal)
                _exchangeRate = value
            End Set
        End Property

        Public Property TransactionType() As TransactionTypeEnum
            Get
                Return _transactionType
            End Get
            Set(ByVal value As TransactionTypeEnum)
                _transactionType = value
            End Set
        End Property

        Public Property ReturnedURN() As Long
            Get
                Return _returnedURN
            End Get
            Set(ByVal value As Long)
                _returnedURN = value
            End Set
        End Property

        ''' <summary>
        ''' Reads from one of two fields depending on the flag, but always writes to _goodsValue.
        ''' Example: set GoodsValue to 100, then set the flag to True and ChequeValueInBaseCurrency
        ''' to 80, and GoodsValue returns 80. Setting GoodsValue to 50 afterwards still returns 80
        ''' while the flag stays True, and 50 once the flag is cleared.
        ''' </summary>
        Public Property GoodsValue() As Decimal
            Get
                ' NM154: If EBC payment then get goods value from EBC cheque value
                ' field else get it from 'normal' goods value field.
                If _isBaseCurrencyPaymentReceipt Then
                    Return _chequeValueInBaseCurrency
                Else
                    Return _goodsValue
                End If
            End Get
            Set(ByVal value As Decimal)
                ' Writes only the plain goods value and never touches _chequeValueInBaseCurrency,
                ' so it has no effect on the result while the flag is set.
                _goodsValue = value
            End Set
        End Property

        ' NM125: Base currency payment receipts
        Public Property IsBaseCurrencyPaymentReceipt() As Boolean
            Get
                Return _isBaseCurrencyPaymentReceipt
            End Get
            Set(ByVal value As Boolean)
                _isBaseCurrencyPaymentReceipt = value
            End Set
        End Property
        ''' <summary>
        ''' Sets the cheque value and also copies it into _goodsValue. GoodsValue therefore reports
        ''' it whether or not the flag is set, until a later GoodsValue assignment replaces the
        ''' copy.
        ''' </summary>
        Public Property ChequeValueInBaseCurrency() As Decimal
            Get
                Return _chequeValueInBaseCurrency
            End Get
            Set(ByVal value As Decimal)
                _chequeValueInBaseCurrency = value
                ' Because of this copy, whichever of ChequeValueInBaseCurrency and GoodsValue is
                ' set last wins for the plain goods value. Reordering those assignments changes
                ' what a record without the flag reports.
                _goodsValue = value
            End Set
        End Property
        ''' <summary>
        ''' Stored on its own. Unlike the base currency value, it feeds no other property in this
        ''' class.
        ''' </summary>
        Public Property ChequeValueInAccountCurrency() As Decimal
            Get
                Return _chequeValueInAccountCurrency
            End Get
            Set(ByVal value As Decimal)
                _chequeValueInAccountCurrency = value
            End Set
        End Property

    End Class


    ''' <summary>
    ''' Analysis line with nominal account, cost centre, department, goods and tax values and a
    ''' narrative. Every property is a plain field read and write, and the string fields start
    ''' empty.
    ''' </summary>
    Public Class NominalAnalysisRecord
        Inherits DataRecord
        Private _referenceNumber As String = String.Empty
        Private _nominalAccount As String = String.Empty
        Private _costCentre As String = String.Empty
        Private _department As String = String.Empty
        Private _goodsValue As Decimal
        Private _taxCode As String = String.Empty
        Private _taxValue As Decimal
        Private _narrative As String = String.Empty

        Public Property ReferenceNumber() As String
            Get
                Return _referenceNumber
            End Get
            Set(ByVal value As String)
                _referenceNumber = value
            End Set
        End Property

        Public Property NominalAccount() As String
            Get
                Return _nominalAccount
            End Get
            Set(ByVal value As String)
                _nominalAccount = value
            End Set
        End Property

        Public Property CostCentre() As String
            Get
                Return _costCentre
            End Get
            Set(ByVal value As String)
                _costCentre = value
            End Set
        End Property

        Public Property Department() As String
            Get
                Return _department
            End Get
            Set(ByVal value As String)
                _department = value
            End Set
        End Property

        Public Property GoodsValue() As Decimal
            Get
                Return _goodsValue
            End Get
            Set(ByVal value As Decimal)
                _goodsValue = value
            End Set
        End Property

        Public Property TaxCode() As String
            Get
                Return _taxCode
            End Get
            Set(ByVal value As String)
                _taxCode = value
            End Set
        End Property

        Public Property TaxValue() As Decimal
            Get
                Return _taxValue
            End Get
            Set(ByVal value As Decimal)
                _taxValue = value
            End Set
        End Property

        Public Property Narrative() As String
            Get
                Return _narrative
            End Get
            Set(ByVal value As String)
                _narrative = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Smaller analysis line holding only a reference, goods value, tax value and tax code. All are
    ''' stored as given, with no calculation linking goods and tax.
    ''' </summary>
    Public Class TaxAnalysisRecord
        Inherits DataRecord
        Private _referenceNumber As String = String.Empty
        Private _goodsValue As Decimal
        Private _taxValue As Decimal
        Private _taxCode As String = String.Empty

        Public Property ReferenceNumber() As String
            Get
                Return _referenceNumber
            End Get
            Set(ByVal value As String)
                _referenceNumber = value
            End Set
        End Property

        Public Property GoodsValue() As Decimal
            Get
                Return _goodsValue
            End Get
            Set(ByVal value As Decimal)
                _goodsValue = value
            End Set
        End Property

        Public Property TaxValue() As Decimal
            Get
                Return _taxValue
            End Get
            Set(ByVal value As Decimal)
                _taxValue = value
            End Set
        End Property

        Public Property TaxCode() As String
            Get
                Return _taxCode
            End Get
            Set(ByVal value As String)
                _taxCode = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Encapsulates the simple concept of account analysis codes or headings. Used by SalesLedgerAccountOLE and 
    ''' PurchaseLedgerAccountOLE to provide a heading/value pair
    ''' </summary>
    ''' <remarks></remarks>
    Public Class AnalysisCode
        Inherits DataRecord

        Private _headingValue As String = String.Empty
        Private _headingTitle As String = String.Empty

        ''' <summary>
        ''' The parameterless form leaves both title and value as empty strings.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Creates a combined heading/value analysis code instance.
        ''' </summary>
        ''' <param name="heading">The heading description as recorded in Sage.</param>
        ''' <param name="value">The value associated with the heading.</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal heading As String, ByVal value As String)
            MyBase.New()
            ' Assigns through the properties rather than the fields, so the setters run for values
            ' passed here too.
            HeadingTitle = heading
            HeadingValue = value
        End Sub

        Public Property HeadingValue() As String
            Get
                Return _headingValue
            End Get
            Set(ByVal value As String)
                _headingValue = value
            End Set
        End Property

        Public Property HeadingTitle() As String
            Get
                Return _headingTitle
            End Get
            Set(ByVal value As String)
                _headingTitle = value
            End Set
        End Property

    End Class

End Namespace
