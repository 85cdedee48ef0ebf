Imports Obtaza.SageLink.Collections
Imports Obtaza.SageLink.ObjectStore

''' <summary>
''' Supplier account creation. OnLineProcessed passes the DataRecord itself, matching
''' ICustomerAccount rather than the sender and EventArgs signature of IPurchaseLedger.
''' </summary>
Public Interface ISupplierAccount

    ''' <summary>
    ''' Event raised after each Account record is processed
    ''' </summary>
    ''' <param name="line">Current Record being processed</param>
    ''' <remarks>This event is only raised when CreateAccount is called.</remarks>
    Event OnLineProcessed(ByVal line As DataRecord)

    ''' <summary>
    ''' Creates an Account in Sage from a record set
    ''' </summary>
    ''' <param name="dataRecords">DataRecordCollection object containing the data to be posted</param>
    ''' <returns>Boolean value indicating if the process was successful</returns>
    ''' <remarks>(NOTE: The DataRecordCollection object must hold valid account reference codes)</remarks>
    Function CreateAccount(ByVal dataRecords As DataRecordCollection) As Boolean

End Interface
