Imports Obtaza.SageLink.Collections
Imports Obtaza.SageLink.ObjectStore


''' <summary>
''' Unlike ISalesLedger and IPurchaseLedger, OnLineProcessed here passes the DataRecord directly
''' rather than sender and EventArgs, so handlers cannot be shared between them. Invoice, credit
''' note and general transaction imports each take the full collection and return one Boolean.
''' </summary>
Public Interface INominalLedger

    ''' <summary>
    ''' Event raised after each Transaction record is processed
    ''' </summary>
    ''' <param name="line">Current Record being processed</param>
    ''' <remarks>This event is only raised when ProcessTransactions is called.</remarks>
    Event OnLineProcessed(ByVal line As DataRecord)
	''' <summary>
	''' Creates an Invoice in Sage from a record set
	''' </summary>
	''' <param name="dataRecords">DataRecordCollection object containing the data to be posted</param>
	''' <returns>Boolean value indicating if the process was successful</returns>
    Function CreateInvoice(ByVal dataRecords As DataRecordCollection) As Boolean
	''' <summary>
	''' Creates a Credit Note in Sage from a record set
	''' </summary>
	''' <param name="dataRecords">DataRecordCollection object containing the data to be posted</param>
	''' <returns>Boolean value indicating if the process was successful</returns>
    Function CreateCreditNote(ByVal dataRecords As DataRecordCollection) As Boolean
	''' <summary>
	''' Processes (Imports) Nominal Ledger Transaction records detailed in the dataset
	''' </summary>
	''' <param name="dataRecords">DataRecordCollection object containing the data to be posted</param>
	''' <returns>Boolean value indicating if the process was successful</returns>
    Function ProcessTransactions(ByVal dataRecords As DataRecordCollection) As Boolean
End Interface
