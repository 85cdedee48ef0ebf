Namespace Exceptions
    ''' <summary>
    ''' Base for the lookup and connection failures below. Subclasses supply their text by
    ''' overriding Message, so the base message and InnerException stay unset.
    ''' </summary>
    Public Class SageException
        Inherits System.Exception
        ''' <summary>
        ''' Protected so that subclasses can read it. No subclass shown here passes a real value:
        ''' CompanyNotFoundException and InvalidLoginException pass String.Empty, and every other
        ''' subclass leaves it Nothing through the parameterless constructor.
        ''' </summary>
        Protected _connectionString As String
        ''' <summary>
        ''' No constructor takes a company name, so CompanyNotFoundException and
        ''' InvalidLoginException assign this protected field directly.
        ''' </summary>
        Protected _companyName As String

        ''' <summary>
        ''' Leaves both fields Nothing. Every subclass that does not call the string overload
        ''' reaches this constructor, either explicitly or implicitly.
        ''' </summary>
        Public Sub New()

        End Sub
        ''' <summary>
        ''' Only stores the string. The text a caller sees still comes from each subclass's Message
        ''' override.
        ''' </summary>
        Public Sub New(ByVal connectionString As String)
            _connectionString = connectionString

        End Sub

        ''' <summary>
        ''' Returns String.Empty for CompanyNotFoundException and InvalidLoginException, and Nothing
        ''' for the other subclasses.
        ''' </summary>
        Public ReadOnly Property ConnectionString() As String
            Get
                Return _connectionString
            End Get
        End Property

        ''' <summary>
        ''' Set only by CompanyNotFoundException and InvalidLoginException; Nothing for the others.
        ''' </summary>
        Public ReadOnly Property ActiveCompany() As String
            Get
                Return _companyName
            End Get
        End Property
    End Class


    ''' <summary>
    ''' Carries no state, so its Message is the same fixed text every time. It directs the caller to
    ''' ComponentManager.ModuleName.
    ''' </summary>
    Public Class InvalidModuleNameException
        Inherits SageException

        Public Sub New()
        End Sub

        ''' <summary>
        ''' The returned text ends with a trailing space, so trim it before comparing or
        ''' concatenating.
        ''' </summary>
        Public Overrides ReadOnly Property Message() As String
            Get
                Return "ModuleName is not specified for this component. Please use ComponentManager.ModuleName to set the modulename "
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Stateless like InvalidModuleNameException. Its fixed text directs the caller to
    ''' ComponentManager.LicenseParameterText instead.
    ''' </summary>
    Public Class InvalidLicenseParameterTextException
        Inherits SageException

        Public Sub New()
        End Sub

        Public Overrides ReadOnly Property Message() As String
            Get
                Return "License Parameter Text is not specified for this component. Please use ComponentManager.LicenseParameterText to set the parameter text value "
            End Get
        End Property
    End Class

    Public Class GeneralException
        Inherits SageException

        ''' <summary>
        ''' Holds the wrapped exception itself, not a copy of its text. Message reads the text from
        ''' it on each access.
        ''' </summary>
        Private _ex As Global.System.Exception
        ''' <summary>
        ''' Only the wrapped exception's Message is exposed, and ex must not be Nothing. Its type
        ''' and stack trace are not kept as InnerException.
        ''' </summary>
        Public Sub New(ByVal ex As Exception)
            ' Calling the base constructor this way leaves ConnectionString as Nothing.
            MyBase.New()
            _ex = ex
        End Sub

        Public Overrides ReadOnly Property Message() As String
            Get
                ' If the constructor was given Nothing, this line throws a NullReferenceException
                ' when Message is read, not when the exception is created.
                Return _ex.Message
            End Get
        End Property

    End Class


    ''' <summary>
    '''  Thrown when a company is not setup in sage but operations are being applied for that company
    ''' </summary>
    Public Class CompanyNotFoundException
        Inherits SageException

        Public Sub New(ByVal companyName As String)
            ' Passes String.Empty, so ConnectionString returns an empty string rather than
            ' Nothing.
            MyBase.New(String.Empty)
            Me._companyName = companyName
        End Sub

        Public Overrides ReadOnly Property Message() As String
            Get
                ' For example, companyName "ABC" gives "Unable to connect to specified company
                ' 'ABC'. Company is not setup in sage."
                Return String.Format("Unable to connect to specified company '{0}'. Company is not setup in sage.", _companyName)
            End Get
        End Property

    End Class


    Public Class InvalidNominalSpecificationException
        Inherits SageException

        ''' <summary>
        ''' These three are protected so that InvalidBankNominalSpecificationException can format
        ''' its own message from them.
        ''' </summary>
        Protected _nominalAccount As String
        Protected _costCenter As String
        Protected _department As String

        ''' <summary>
        ''' Has no explicit base call, so the parameterless SageException constructor runs and
        ''' ConnectionString is Nothing.
        ''' </summary>
        Public Sub New(ByVal nominalAccount As String, ByVal costCenter As String, ByVal department As String)
            _nominalAccount = nominalAccount
            _costCenter = costCenter
            _department = department
        End Sub

        Public Overrides ReadOnly Property Message() As String
            Get
                ' For example, account 4000, cost centre 10 and department 2 give "Invalid Nominal
                ' Specification (4000/10/2)".
                Return String.Format("Invalid Nominal Specification ({0}/{1}/{2})", _nominalAccount, _costCenter, _department)
            End Get
        End Property

    End Class


    ''' <summary>
    ''' Derives from InvalidNominalSpecificationException, so a catch for that type also takes this
    ''' one. Place this catch first to handle it separately.
    ''' </summary>
    Public Class InvalidBankNominalSpecificationException
        Inherits InvalidNominalSpecificationException

        Public Sub New(ByVal nominalAccount As String, ByVal costCenter As String, ByVal department As String)
            ' Passes all three values through unchanged. Only the wording of Message differs from
            ' the base class.
            MyBase.New(nominalAccount, costCenter, department)
        End Sub

        Public Overrides ReadOnly Property Message() As String
            Get
                ' For example, account 1200, cost centre 0 and department 0 give "No Bank Account
                ' found with given Nominal Specification (1200/0/0)".
                Return String.Format("No Bank Account found with given Nominal Specification ({0}/{1}/{2})", _nominalAccount, _costCenter, _department)
            End Get
        End Property
    End Class


    Public Class InvalidCostCentreException
        Inherits SageException

        Protected _costCenter As String

        Public Sub New(ByVal costCenter As String)
            _costCenter = costCenter
        End Sub

        Public Overrides ReadOnly Property Message() As String
            Get
                ' String.Format writes a Nothing argument as empty text, so a Nothing cost centre
                ' gives "Invalid Cost Centre ''".
                Return String.Format("Invalid Cost Centre '{0}'", _costCenter)
            End Get
        End Property
    End Class

    Public Class InvalidDepartmentException
        Inherits SageException

        Protected _department As String

        Public Sub New(ByVal department As String)
            _department = department
        End Sub

        Public Overrides ReadOnly Property Message() As String
            Get
                ' For example, department "2" gives "Invalid Department '2'".
                Return String.Format("Invalid Department '{0}'", _department)
            End Get
        End Property

    End Class

    Public Class InvalidNominalCategoryCodeException
        Inherits SageException

        Protected _categoryCode As String

        Public Sub New(ByVal categoryCode As String)
            _categoryCode = categoryCode
        End Sub

        Public Overrides ReadOnly Property Message() As String
            Get
                ' For example, category code "7" gives "Invalid Nominal Catgeory Code '7'". The
                ' misspelling is part of the returned text.
                Return String.Format("Invalid Nominal Catgeory Code '{0}'", _categoryCode)
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Derives from System.Exception, not SageException, so a catch for SageException does not take
    ''' it.
    ''' </summary>
    Public Class InvalidBankReferenceException
        Inherits System.Exception
        ''' <summary>
        ''' Because this class does not derive from SageException, it has no ConnectionString or
        ''' ActiveCompany properties. The reference is kept only for its message.
        ''' </summary>
        Private _bankRef As String
        Public Sub New(ByVal bankRef As String)
            MyBase.New()
            _bankRef = bankRef
        End Sub

        Public Overrides ReadOnly Property Message() As String
            Get
                ' For example, bankRef "1200" gives "No Bank Account found for given Reference No:
                ' (1200)".
                Return String.Format("No Bank Account found for given Reference No: ({0})", _bankRef)
            End Get
        End Property
    End Class

    Public Class InvalidLoginException
        Inherits SageException
        Private _loginName As String
        Public Sub New(ByVal companyName As String, ByVal loginName As String)
            ' Passes String.Empty as the connection string, the same as CompanyNotFoundException.
            MyBase.New(String.Empty)
            ' Assigns the protected base field, so ActiveCompany returns this company name.
            _companyName = companyName
            _loginName = loginName
        End Sub

        ''' <summary>
        ''' Unlike CompanyNotFoundException, the company name is not quoted. For example, company
        ''' "Main" and login "manager" give "...company Main under the login manager and password
        ''' &lt;hidden&gt;".
        ''' </summary>
        Public Overrides ReadOnly Property Message() As String
            Get
                ' The password is never passed in, so it cannot appear in the message.
                Return String.Format("Unable to connect to company {0} under the login {1} and password <hidden>", _companyName, _loginName)
            End Get
        End Property
    End Class


    Public Class InvalidCountryCodeException
        Inherits SageException
        Private _countryCode As String
        Public Sub New(ByVal countryCode As String)
            MyBase.New()
            _countryCode = countryCode
        End Sub

        Public Overrides ReadOnly Property Message() As String
            Get
                ' For example, countryCode "GB" gives "No Country found for the given Country IATA
                ' Code (GB)".
                Return String.Format("No Country found for the given Country IATA Code ({0})", _countryCode)
            End Get
        End Property
    End Class


    Public Class InvalidTaxCodeException
        Inherits SageException
        Private _taxCode As String
        Public Sub New(ByVal taxCode As String)
            MyBase.New()
            _taxCode = taxCode
        End Sub

        Public Overrides ReadOnly Property Message() As String
            Get
                ' For example, taxCode "T1" gives "No Tax Detail found for the given Tax Code
                ' (T1)".
                Return String.Format("No Tax Detail found for the given Tax Code ({0})", _taxCode)
            End Get
        End Property
    End Class

    Public Class InvalidCurrencyISOCodeException
        Inherits SageException
        Private _currencyISOCode As String
        Public Sub New(ByVal currencyISOCode As String)
            MyBase.New()
            _currencyISOCode = currencyISOCode
        End Sub

        Public Overrides ReadOnly Property Message() As String
            Get
                ' For example, currencyISOCode "GBP" gives "No Currency found for the given
                ' Currency ISO Code (GBP)".
                Return String.Format("No Currency found for the given Currency ISO Code ({0})", _currencyISOCode)
            End Get
        End Property
    End Class

End Namespace
