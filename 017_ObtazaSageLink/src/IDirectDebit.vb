Imports Obtaza.SageLink.Collections

''' <summary>
''' Only loads transactions and returns them; it posts nothing to Sage.
''' </summary>
Public Interface IDirectDebit
    ''' <summary>
    ''' Loads all transactions to be processed for the given processing date.
    ''' </summary>
    ''' <param name="processingDate">Refers to Transactions that should be processed on the given date.</param>
    ''' <returns>DataRecordCollection containing all the Transactions.</returns>
    Function LoadTransactions(ByVal processingDate As Date) As DataRecordCollection
End Interface
