Imports Obtaza.SageLink.Collections
Imports Obtaza.SageLink.ObjectStore


''' <summary>
''' Cash book posting contract. OnLineProcessed passes each DataRecord, per its remarks only during
''' ProcessTransactions. CreatePayments and CreateReceipt report a single Boolean for the whole
''' collection, so per-record failures surface only through that result or exceptions.
''' </summary>
Public Interface ICashBook

    ''' <summary>
    ''' Event raised after each Transaction record is processed
    ''' </summary>
    ''' <param name="line">Current Record being processed</param>
    ''' <remarks>This event is only raised when ProcessTransactions is called.</remarks>
    Event OnLineProcessed(ByVal line As DataRecord)

    ''' <summary>
    ''' Creates Payments in Sage from a record set
    ''' </summary>
    ''' <param name="dataRecords">DataRecordCollection object containing the data to be posted</param>
    ''' <returns>Boolean value indicating if the process was successful</returns>
    ''' <remarks>(NOTE: The DataRecordCollection object must hold valid AccountReferences and order numbers)</remarks>
    Function CreatePayments(ByVal dataRecords As DataRecordCollection) As Boolean

    ''' <summary>
    ''' Creates Receipt in Sage from a record set
    ''' </summary>
    ''' <param name="dataRecords">DataRecordCollection object containing the data to be posted</param>
    ''' <returns>Boolean value indicating if the process was successful</returns>
    ''' <remarks>(NOTE: The DataRecordCollection object must hold valid AccountReferences and order numbers)</remarks>
    Function CreateReceipt(ByVal dataRecords As DataRecordCollection) As Boolean

    ''' <summary>
    ''' Processes Sales Transaction records detailed in the dataset
    ''' </summary>
    ''' <param name="dataRecords">DataRecordCollection object containing the data to be posted</param>
    ''' <returns>Boolean value indicating if the process was successful</returns>
    Function ProcessTransactions(ByVal dataRecords As DataRecordCollection) As Boolean
End Interface
