Imports System.Collections

''' <summary>
''' Connection and transaction control for a Sage company. Every member reports success as a Boolean
''' or throws; none returns connection details.
''' </summary>
Public Interface ISageApplication

    ''' <summary>
    ''' Checks if current instance can connect to sage with given username and password
    ''' </summary>
    ''' <param name="userName">username for Sage Connect</param>
    ''' <param name="password">password for Sage Connect</param>
    ''' <returns>Boolean value indicating whether connection was successful</returns>
    Function CanConnect(ByVal userName As String, ByVal password As String) As Boolean
    ''' <summary>
    ''' Connects to a specfific company database in the already running Sage instance, 
    ''' or if there is no instance running, it starts one with the given username and password
    ''' </summary>
    ''' <param name="userName">username for Sage Connect</param>
    ''' <param name="password">password for Sage Connect</param>
    ''' <param name="companyName">Company database to connect to once application has started</param>
    ''' <returns>Boolean value indicating whether connection was successful</returns>
    Function Connect(ByVal userName As String, ByVal password As String, ByVal companyName As String) As Boolean
    ''' <summary>
    ''' To connect with current company
    ''' </summary>
    ''' <param name="userName">username for Sage Connect</param>
    ''' <param name="password">password for Sage Connect</param>
    ''' <returns>Boolean value indicating whether connection was successful</returns>
    Function Connect(ByVal userName As String, ByVal password As String) As Boolean
    ''' <summary>
    ''' Disconnects an instance of Sage from the current Company database.
    ''' If this is the only client connected to the Sage application, then 
    ''' Sage application is closed.
    ''' </summary>
    ''' <returns>Boolean value indicating whether connection was successful</returns>
    Function Disconnect() As Boolean
    ''' <summary>
    ''' Disconnects the current company and connects to another company
    ''' </summary>
    ''' <param name="companyName">The name of the company database to change to</param>
    ''' <returns>Boolean value indicating whether connection was successful</returns>
    Function ChangeCompany(ByVal companyName As String) As Boolean

    ''' <summary>
    ''' Gets a list of companies on the currently running instance of Sage
    ''' </summary>
    ''' <returns>An ArrayList object containing the company names</returns>
    Function GetCompanyList() As ArrayList
	''' <summary>
	''' Typed as Object, so callers cast it to the concrete Sage object the implementer uses.
	''' </summary>
	Property RunningInstance() As Object
	''' <summary>
	''' The mode is one of RequiresNew, Required or UseTransaction. CommitTran takes the same enum
	''' type.
	''' </summary>
	Sub BeginTran(ByVal mode As TransactionModeEnum)
	Sub CommitTran(ByVal mode As TransactionModeEnum)
	''' <summary>
	''' Takes no mode argument, unlike BeginTran and CommitTran.
	''' </summary>
	Sub Rollback()
End Interface
