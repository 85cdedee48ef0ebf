Imports Obtaza.SageLink.Collections
Imports Obtaza.SageLink.ObjectStore

''' <summary>
''' The journal event passes the DataRecord. The whole collection is posted as one batch call
''' returning a single Boolean.
''' </summary>
Public Interface INominalJournal

	''' <summary>
	''' Event raised after a journal record is created
	''' </summary>
	''' <param name="line">Current record being processed</param>
    Event OnLineProcessed(ByVal line As DataRecord)

	''' <summary>
	''' Create a nominal batch from a record set
	''' </summary>
	''' <param name="dataRecords">DataRecordCollection object containing the data to be posted</param>
	''' <returns>Boolean value indicating if the process was successful</returns>
	''' <remarks>(NOTE: The DataRecordCollection object must hold code analysis for all journal lines)</remarks>
    Function PostNominalJournalBatch(ByVal dataRecords As DataRecordCollection) As Boolean
End Interface
