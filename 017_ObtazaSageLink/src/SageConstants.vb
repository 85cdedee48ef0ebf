Imports System.Collections.Generic
Imports Obtaza.SageLink.ObjectStore

''' <summary>
''' Identifies the version of Sage used.
''' </summary>
Public Enum SageVersionEnum
	''' <summary>
	''' Selects which Sage product the library works against. No explicit values are set, so Sage200
	''' is 0 and Line50 is 1, and reordering the members changes both.
	''' </summary>
	Sage200
	Line50
End Enum

''' <summary>
''' Identifies the Obtaza.SageLink.Built in ledger numbers
''' </summary>
Public Enum LedgerNumberEnum
	''' <summary>
	''' The ledger numbers are explicit and not contiguous. Keep every value explicit when adding a
	''' member, or it will take the previous value plus one.
	''' </summary>
	Sales = 1
	Purchase = 2
	Nominal = 3
	StockControl = 6
	SOP = 7
	POP = 8
	CashBook = 10
End Enum

''' <summary>
''' Identifies Sales, Purchase and Nominal transaction types
''' </summary>
Public Enum TransactionTypeEnum
    ''' <summary>
    ''' No explicit values are set: Invoice is 0 and each later member counts up by one, so new
    ''' members belong at the end.
    ''' </summary>
    Invoice
    CreditNote
    Receipt
    Payment
    OpeningBalanceInvoice
    OpeningBalanceCreditNote
    ''' <summary>
    ''' Other names the callers use for the same posting types.
    ''' </summary>
    Credit = CreditNote
    SalesInvoice = Invoice
    SalesCreditNote = CreditNote
    SalesOpInvoice = OpeningBalanceInvoice
    SalesOpCredit = OpeningBalanceCreditNote
    SalesPayment = Payment
    SalesReceipt = Receipt
End Enum

''' <summary>
''' Trader Payment Due from date types
''' </summary>
Public Enum TraderPaymentDueFromEnum
	''' <summary>
	''' The values 0 to 3 are set explicitly. Keep them fixed when renaming or reordering members.
	''' </summary>
	PaymentDueFromCalenderMonth = 0
	PaymentDueFromStartOfMonth = 1
	PaymentDueFromEndOfMonth = 2
	PyamentDueFromDocumentDate = 3
End Enum

Public Enum OrderTypeEnum
	SalesOrder = 0
	SalesReturn = 1
	Proforma = 2
End Enum

Public Enum OrderLineTypeEnum
	Standard = 1
	FreeText = 2
	Charge = 3
	Comment = 4
End Enum

Public Enum OrderEntryTypeEnum
	FullEntry = 0
	RapidEntry = 1
	TradeEntry = 2
End Enum

Public Enum PaymentWithOrderTypeEnum
    Full = 0
    Part = 1
End Enum

''' <summary>
''' Passed to ISageApplication.BeginTran and CommitTran.
''' </summary>
Public Enum TransactionModeEnum
	RequiresNew = 0
	Required = 1
	UseTransaction = 2
End Enum

Namespace Exceptions
''' <summary>
''' Exception collection for business logic exceptions.
''' </summary>
Public Class AllowableExceptionCollection
    Inherits List(Of AllowableExceptionBase)

End Class

End Namespace


#Region " Toolkit Import Results "

''' <summary>
''' A code that represents a specific data import
''' </summary>
''' <remarks>
''' This enumeration defines a code that is then 
''' used to identify the errors and notices 
''' generated when a data import is performed.
''' </remarks>
Public Enum ImportCodeEnum

    ''' <summary>
    ''' Codes are grouped in tens by area: 10s for the sales ledger, 20s for the purchase ledger, 30
    ''' for SOP, 40 for POP and 50 for nominal. The unit digit marks the record kind, e.g. 11 and 21
    ''' are both invoices and credit notes.
    ''' </summary>
    SLCustomerAccounts = 10
    SLInvoiceCreditNotes = 11
    SLReceiptPayments = 12

    PLSupplierAccounts = 20
    PLInvoiceCreditNotes = 21
    PLReceiptPayments = 22

    SOPOrderReturns = 30

    POPOrderReturns = 40

    NominalSpecifications = 50


End Enum

#End Region

#Region " File Formats "

''' <summary>
''' The type of file format that is being imported
''' </summary>
''' <remarks>
''' This enumeration defines the format in which 
''' a import file is created.
''' </remarks>
Public Enum FileFormatTypeEnum

    ''' <remarks>
    ''' Refers to Comma Separated Value format
    ''' </remarks>
    CommaSeparated

    CustomSeparator

End Enum

''' <summary>
''' Describes how fields and rows are laid out in the file, separately from the separator chosen by
''' FileFormatTypeEnum.
''' </summary>
Public Enum FileLayoutTypeEnum
    ''' <remarks>
    ''' Refers to standard format, i.e first line of the file will contain 
    ''' the names of all the fieldnames, while all the other lines will 
    ''' the values of each fieldname.
    ''' </remarks>
    StandardFormat

    ''' <remarks>
    ''' Refers to standard format, with no fieldnames on the first line.
    ''' </remarks>
    StandardFormatWithNoHeader

    ''' <remarks>
    ''' Refers to a custom format, where each value has field delimiters.
    ''' The value of each field can span multiple lines.
    '''   e.g. 
    '''     [Account Reference] = IJE11
    '''     [Account Short Name] = 
    '''         "Insurance Co.
    '''           International"
    ''' </remarks>
    CustomFormat
End Enum

#End Region
