Imports Obtaza.SageLink.ObjectStore.NominalLedger
Imports Obtaza.SageLink.Exceptions

Namespace ObjectStore.NominalLedger

#Region "Nominal Specification object record"
    ''' <summary>
    ''' Nominal Specification Object
    ''' </summary>
    ''' <remarks></remarks>
    Public Class NominalSpecificationRecord
        Inherits DataRecord

#Region "local variables"
        ''' <summary>
        ''' Both links stay Nothing until a caller assigns them. The constructors reset only the
        ''' consolidated link, so Parent always starts as Nothing.
        ''' </summary>
        Private _parentNominalSpecification As NominalSpecificationRecord
        Private _consolidatedSpecification As NominalSpecificationRecord
        ''' <summary>
        ''' The whole category record is held here, not just its code, so the description and
        ''' reporting type come with the account. Read it through NominalCategory, which will not
        ''' hand back Nothing.
        ''' </summary>
        Private _nominalCategory As NominalCategoryRecord
        Private _accountNumber As String
        ''' <summary>
        ''' This is kept apart from NominalCategory.Code. Nothing in this class copies one into the
        ''' other, so a caller that sets only one leaves the two out of step.
        ''' </summary>
        Private _categoryCode As String
        Private _costCentre As String
        Private _costCentreName As String
        Private _department As String
        Private _accountName As String
        Private _accountType As Integer
        ''' <summary>
        ''' Both constructors default this to 36. The documentation comment gives the unit as
        ''' months.
        ''' </summary>
        Private _keeptransactionFor As Integer
        Private _batchTotalsOnly As Boolean
        ''' <summary>
        ''' Neither constructor sets this, so it starts False from the language default.
        ''' JournalsAllowed, by contrast, starts True.
        ''' </summary>
        Private _showNominalCodeBalance As Boolean
        Private _journalsAllowed As Boolean
#End Region

#Region "parent"
        ''' <summary>
        ''' Parent specification ?
        ''' </summary>
        Public Property Parent() As NominalSpecificationRecord
            Get
                Return _parentNominalSpecification
            End Get
            Set(ByVal value As NominalSpecificationRecord)
                _parentNominalSpecification = value
            End Set
        End Property

        ''' <summary>
        ''' Holds the consolidated specification for the requested ?
        ''' </summary>
        Public Property ConsolidatedNominalSpecification() As NominalSpecificationRecord
            Get
                Return _consolidatedSpecification
            End Get
            Set(ByVal value As NominalSpecificationRecord)
                _consolidatedSpecification = value
            End Set
        End Property
#End Region

#Region "Nominal Category"
        'Note - finally decided to change our Nominal Info object to include a sub object: NominalCategory. This is now the supported
        '       way, even though we have to do a bit of work to enable the connector... its worth it.
        'Thu 16th March 2006.
        ''' <summary>
        ''' Nomianl category
        ''' </summary>
        Public Property NominalCategory() As NominalCategoryRecord
            Get
                ' Reading the category before one is assigned throws rather than returning
                ' Nothing. Callers must set it first, or catch
                ' InvalidNominalCategoryCodeException. The exception carries an empty code because
                ' no code is known here.
                If _nominalCategory Is Nothing Then
                    Throw New InvalidNominalCategoryCodeException(String.Empty)
                End If
                Return _nominalCategory
            End Get
            Set(ByVal value As NominalCategoryRecord)
                ' Nothing is accepted here. The failure only shows on the next read.
                _nominalCategory = value
            End Set
        End Property
#End Region

#Region "account info"
        ''' <summary>
        ''' Nomianl account reference
        ''' </summary>
        Public Property AccountNumber() As String
            Get
                Return _accountNumber
            End Get
            Set(ByVal value As String)
                _accountNumber = value
            End Set
        End Property

        ''' <summary>
        ''' Get/Set the Nominal Category Code
        ''' </summary>
        Public Property CategoryCode() As String
            Get
                Return _categoryCode
            End Get
            Set(ByVal value As String)
                _categoryCode = value
            End Set
        End Property

        ''' <summary>
        ''' Nomianl account's cost centre
        ''' </summary>
        Public Property CostCentre() As String
            Get
                Return _costCentre
            End Get
            Set(ByVal value As String)
                _costCentre = value
            End Set
        End Property

        ''' <summary>
        ''' Nomianl account's cost centre name
        ''' </summary>
        Public Property CostCentreName() As String
            Get
                Return _costCentreName
            End Get
            Set(ByVal value As String)
                _costCentreName = value
            End Set
        End Property

        ''' <summary>
        ''' Nomianl account's department
        ''' </summary>
        Public Property DepartmentNumber() As String
            Get
                Return _department
            End Get
            Set(ByVal value As String)
                _department = value
            End Set
        End Property

        ''' <summary>
        ''' Nomianl account's name
        ''' </summary>
        Public Property AccountName() As String
            Get
                Return _accountName
            End Get
            Set(ByVal value As String)
                _accountName = value
            End Set
        End Property

        ''' <summary>
        ''' Nomianl account's type
        ''' </summary>
        Public Property AccountType() As Integer
            Get
                Return _accountType
            End Get
            Set(ByVal value As Integer)
                _accountType = value
            End Set
        End Property

        ''' <summary>
        ''' Nomianl account's transaction retention period in months
        ''' </summary>
        Public Property KeepTransactionFor() As Integer
            Get
                Return _keeptransactionFor
            End Get
            Set(ByVal value As Integer)
                _keeptransactionFor = value
            End Set
        End Property

        ''' <summary>
        ''' Nomianl account's transaction totals only flag
        ''' </summary>
        Public Property BatchTotalsOnly() As Boolean
            Get
                Return _batchTotalsOnly
            End Get
            Set(ByVal value As Boolean)
                _batchTotalsOnly = value
            End Set
        End Property

        ''' <summary>
        ''' Nomianl account's show nominal code balance flag
        ''' </summary>
        Public Property ShowNominalCodeBalance() As Boolean
            Get
                Return _showNominalCodeBalance
            End Get
            Set(ByVal value As Boolean)
                _showNominalCodeBalance = value
            End Set
        End Property

        ''' <summary>
        ''' Nomianl account's journals allowed flag
        ''' </summary>
        Public Property JournalsAllowed() As Boolean
            Get
                Return _journalsAllowed
            End Get
            Set(ByVal value As Boolean)
                _journalsAllowed = value
            End Set
        End Property

        ''' <summary>
        ''' Nominal specification as account/cost centre/department
        ''' </summary>
        Public ReadOnly Property NominalSpecification() As String
            Get
                ' Empty parts stay as empty slots between the separators. Account "4000" with no
                ' cost centre or department gives "4000//", and the full form gives "4000/CC1/D2".
                ' An unset account number also formats as empty, so a default record gives "//".
                Return String.Format("{0}/{1}/{2}", AccountNumber, CostCentre, DepartmentNumber)
            End Get
        End Property
#End Region

#Region "New constructor"
        ''' <summary>
        ''' Account number and category code are left as Nothing. The other strings start empty, so
        ''' the account is the only part of NominalSpecification that can be unset.
        ''' </summary>
        Sub New()
            _consolidatedSpecification = Nothing
            _costCentre = String.Empty
            _costCentreName = String.Empty
            _department = String.Empty
            _accountName = String.Empty
            _accountType = 0
            ' The three-argument constructor repeats these defaults. A change to one block has to
            ' be copied to the other, or the two ways of building a record will differ.
            _keeptransactionFor = 36
            _batchTotalsOnly = False
            _journalsAllowed = True
        End Sub

        ''' <summary>
        ''' This resets the same defaults first and then applies the arguments. A Nothing cost
        ''' centre or department passed in therefore replaces the empty default with Nothing.
        ''' </summary>
        Sub New(ByVal accountNo As String, ByVal costCentre As String, ByVal department As String)
            _consolidatedSpecification = Nothing
            _costCentre = String.Empty
            _costCentreName = String.Empty
            _department = String.Empty
            _accountName = String.Empty
            _accountType = 0
            _keeptransactionFor = 36
            _batchTotalsOnly = False
            _journalsAllowed = True

            Me.AccountNumber = accountNo
            Me.CostCentre = costCentre
            Me.DepartmentNumber = department
        End Sub
#End Region

    End Class
#End Region

#Region "Nominal Category Object"
    ''' <summary>
    ''' Nominal Category Object
    ''' </summary>
    ''' <remarks></remarks>
    Public Class NominalCategoryRecord
        Inherits DataRecord


#Region "Category Code"
        ''' <summary>
        '''Nominal category code
        ''' </summary>
        Private _categoryCode As String

        ''' <summary>
        '''Nominal category code
        ''' </summary>
        Public Property Code() As String
            Get
                Return _categoryCode
            End Get
            Set(ByVal value As String)
                _categoryCode = value
            End Set
        End Property

        ''' <summary>
        ''' Nominal category description
        ''' </summary>
        Private _description As String

        ''' <summary>
        ''' Nominal category description
        ''' </summary>
        Public Property Description() As String
            Get
                Return _description
            End Get
            Set(ByVal value As String)
                _description = value
            End Set
        End Property


        ''' <summary>
        ''' Nominal category type.
        ''' </summary>
        ''' <remarks>Rather than use the Obtaza Report enumeration directly, added to the SageTypeEnumaration
        ''' We'll use this when ever it is Sage and Obtaza inter-working.
        ''' <example>Sales Revenue = SageTypeEnumeration.NominalReportValue.NominalReportSalesRevenue </example></remarks>
        Private _reportingType As Integer

        ''' <summary>
        ''' Nominal Reporting Type
        ''' </summary>
        Public Property NominalReportingType() As Integer
            Get
                ' This is a plain Integer. The class does not check it against any enumeration, so
                ' any value is stored.
                Return _reportingType
            End Get
            Set(ByVal value As Integer)
                _reportingType = value
            End Set
        End Property
#End Region

#Region "constructors"
        ''' <summary>
        ''' There is no parameterless constructor, so a category always starts with a
        ''' caller-supplied code and reporting type. Neither argument is checked, and Nothing is
        ''' stored as given.
        ''' </summary>
        Public Sub New(ByVal code As String, ByVal description As String, ByVal reportingType As Integer)
            Me.Code = code
            Me.Description = description
            Me.NominalReportingType = reportingType
        End Sub
        ''' <summary>
        ''' This is the short form for when only the code and type are known. The description starts
        ''' as an empty string, not Nothing.
        ''' </summary>
        Public Sub New(ByVal code As String, ByVal reportingType As Integer)
            Me.New(code, String.Empty, reportingType)
        End Sub
#End Region
    End Class
#End Region

End Namespace
