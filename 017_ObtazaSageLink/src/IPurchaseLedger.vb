' Contract for posting purchase invoices, credit notes and transactions from record collections.
' Each operation returns a success flag, and the event uses the sender/EventArgs signature.
Imports Obtaza.SageLink.Collections
Imports Obtaza.SageLink.ObjectStore

Public Interface IPurchaseLedger

	Event OnLineProcessed(ByVal sender As Object, ByVal e As EventArgs)

	Function CreateInvoice(ByVal dataRecords As DataRecordCollection) As Boolean
	Function CreateCreditNote(ByVal dataRecords As DataRecordCollection) As Boolean
	Function ProcessTransactions(ByVal dataRecords As DataRecordCollection) As Boolean
End Interface
