Imports System.Xml
Imports Obtaza.SageLink.Collections
Imports Obtaza.SageLink.ObjectStore

''' <summary>
''' Each batch operation has three overloads, taking a DataRecordCollection, an XmlDocument or a
''' file path. The single forms take one order or invoice number. Unlike ISalesOrderProcessing,
''' there is no dispatch; receiving takes its place.
''' </summary>
Public Interface IPurchaseOrderProcessing

    ''' <summary>
    ''' Creates POP Orders in Sage from data in an XmlDocument object.
    ''' </summary>
    ''' <param name="xmlDoc">XmlDocument object containing the data to be posted</param>
    ''' <returns>Boolean value indicating if the process was successful</returns>
    ''' <remarks>(NOTE: The XmlDocument object's schema must match the import schema file "ADVPOPOrders.xsd")</remarks>
    Function ProcessOrders(ByVal xmlDoc As XmlDocument) As Boolean
    ''' <summary>
    ''' Creates POP Orders in Sage using data contained in an Xml Data File
    ''' </summary>
    ''' <param name="filePath">Fully qualified path to the Xml based data file</param>
    ''' <returns>Boolean value indicating if the process was successful</returns>
    ''' <remarks>
    ''' The Xml data file format is specified in the ADVSOPOrders.xsd schema file. 
    ''' This file can be opened directly using MS Excel, and using the schema file 
    ''' as a template as to the structure of the data.
    ''' </remarks>
    Function ProcessOrders(ByVal filePath As String) As Boolean
    ''' <summary>
    ''' The records arrive already parsed, so the XML schema notes on the other overloads do not
    ''' apply.
    ''' </summary>
    Function ProcessOrders(ByVal data As DataRecordCollection) As Boolean
    ''' <summary>
    ''' Creates POP Credits in Sage from data in an XmlDocument object.
    ''' </summary>
    ''' <param name="xmlDoc">XmlDocument object containing the data to be posted</param>
    ''' <returns>Boolean value indicating if the process was successful</returns>
    ''' <remarks>(NOTE: The XmlDocument object's schema must match the import schema file "ADVPOPOrders.xsd")</remarks>
    Function ProcessReturns(ByVal xmlDoc As XmlDocument) As Boolean
    ''' <summary>
    ''' Creates POP Credits in Sage using data contained in an Xml Data File
    ''' </summary>
    ''' <param name="filePath">Fully qualified path to the Xml based data file</param>
    ''' <returns>Boolean value indicating if the process was successful</returns>
    ''' <remarks>
    ''' The Xml data file format is specified in the ADVSOPOrders.xsd schema file. 
    ''' This file can be opened directly using MS Excel, and using the schema file 
    ''' as a template as to the structure of the data.
    ''' </remarks>
    Function ProcessReturns(ByVal filePath As String) As Boolean
    ''' <summary>
    ''' The records arrive already parsed, so the XML schema notes on the other overloads do not
    ''' apply.
    ''' </summary>
    Function ProcessReturns(ByVal data As DataRecordCollection) As Boolean
    ''' <summary>
    ''' Allocates POP Orders in Sage from data contained in a data record set.
    ''' </summary>
    ''' <param name="data">DataRecordCollection object containing the data to be posted</param>
    ''' <returns>Boolean value indicating if the process was successful</returns>
    Function AllocateOrders(ByVal data As DataRecordCollection) As Boolean
    ''' <summary>
    ''' Allocates POP Orders in Sage using data contained in an Xml object.
    ''' </summary>
    ''' <param name="xmlDoc">XmlDocument object containing the data to process</param>
    ''' <returns>Boolean value indicating if the process was successful</returns>
    Function AllocateOrders(ByVal xmlDoc As XmlDocument) As Boolean
    ''' <summary>
    ''' Allocates POP Orders in Sage using data contained in an Xml Data File
    ''' </summary>
    ''' <param name="filePath">Fully qualified path to the Xml based data file</param>
    ''' <returns>Boolean value indicating if the process was successful</returns>
    ''' <remarks>
    ''' The Xml data file format is specified in the ADVPOPOrders.xsd schema file. 
    ''' This file can be opened directly using MS Excel, and using the schema file 
    ''' as a template as to the structure of the data.
    ''' </remarks>
    Function AllocateOrders(ByVal filePath As String) As Boolean
    ''' <summary>
    ''' Allocates one order identified by its number, rather than a batch.
    ''' </summary>
    Function AllocateOrder(ByVal orderNumber As String) As Boolean
	''' <summary>
	''' The order is passed as Object, so the caller supplies whatever order object the implementer
	''' expects.
	''' </summary>
	Function ReceiveOrder(ByVal oPOPOrderReturn As Object) As Boolean
	''' <summary>
	''' The return is passed as Object, like ReceiveOrder, and the caller supplies the implementer's
	''' type.
	''' </summary>
	Function ReceiveReturn(ByVal oPOPOrderReturn As Object) As Boolean
	''' <summary>
	''' Printing and posting follow the same three-overload batch pattern, plus a single-invoice
	''' form that takes a number.
	''' </summary>
	Function PrintInvoices(ByVal data As DataRecordCollection) As Boolean
	Function PrintInvoices(ByVal xmlDoc As XmlDocument) As Boolean
	Function PrintInvoices(ByVal filePath As String) As Boolean
	''' <summary>
	''' Prints one invoice identified by its number.
	''' </summary>
	Function PrintInvoice(ByVal invoiceNumber As String) As Boolean
	Function PostInvoices(ByVal data As DataRecordCollection) As Boolean
	Function PostInvoices(ByVal xmlDoc As XmlDocument) As Boolean
	Function PostInvoices(ByVal filePath As String) As Boolean
	''' <summary>
	''' Posts one invoice identified by its number.
	''' </summary>
	Function PostInvoice(ByVal invoiceNumber As String) As Boolean
End Interface
