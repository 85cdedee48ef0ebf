Imports Obtaza.SageLink.Collections

Namespace ObjectStore.SalesLedger

#Region "Sales Ledger"
#Region "Customer Account Record"
    ''' <summary>
    ''' Customer Account Object
    ''' </summary>
    ''' <remarks></remarks>
    Public Class CustomerAccountRecord
        Inherits DataRecord

#Region "Properties"

        ''' <summary>
        ''' Denotes the Nominal Analysis Code list
        ''' </summary>
        Private _analysisCodes As New DataRecordCollection

        ''' <summary>
        ''' Denotes the Nominal Analysis Code list
        ''' </summary>
        Public Property AnalysisCodes() As DataRecordCollection
            Get
                ' The list is created with the record, so it starts empty rather than Nothing.
                Return _analysisCodes
            End Get
            Set(ByVal value As DataRecordCollection)
                ' The setter swaps the reference and accepts Nothing. A caller holding the old
                ' list no longer changes this record through it.
                _analysisCodes = value
            End Set
        End Property


        ''' <summary>
        ''' Account Reference
        ''' </summary>
        Private _customerAccountNumber As String = String.Empty

        ''' <summary>
        ''' Account Reference
        ''' </summary>
        Public Property CustomerAccountNumber() As String
            Get
                ' Every string on this record starts as an empty string, so a new record has no
                ' Nothing values unless a caller assigns one.
                Return _customerAccountNumber
            End Get
            Set(ByVal value As String)
                _customerAccountNumber = value
            End Set
        End Property

        ''' <summary>
        ''' Name
        ''' </summary>
        Private _customerAccountName As String = String.Empty

        ''' <summary>
        ''' Name
        ''' </summary>
        Public Property CustomerAccountName() As String
            Get
                Return _customerAccountName
            End Get
            Set(ByVal value As String)
                _customerAccountName = value
            End Set
        End Property


        ''' <summary>
        ''' Short Name
        ''' </summary>
        Private _customerAccountShortName As String = String.Empty

        ''' <summary>
        ''' Short Name
        ''' </summary>
        Public Property CustomerAccountShortName() As String
            Get
                ' The short name is held independently of the full name. Nothing derives one from
                ' the other or limits its length.
                Return _customerAccountShortName
            End Get
            Set(ByVal value As String)
                _customerAccountShortName = value
            End Set
        End Property

        ''' <summary>
        ''' Tax Registration Number
        ''' </summary>
        Private _customerTaxRegNo As String = String.Empty

        ''' <summary>
        ''' Tax Registration Number
        ''' </summary>
        Public Property CustomerTaxRegNo() As String
            Get
                ' The tax registration number is stored as given, with no format check.
                Return _customerTaxRegNo
            End Get
            Set(ByVal value As String)
                _customerTaxRegNo = value
            End Set
        End Property

        ''' <summary>
        ''' Credit Limit
        ''' </summary>
        Private _creditLimit As Decimal

        ''' <summary>
        ''' Credit Limit
        ''' </summary>
        Public Property CreditLimit() As Decimal
            Get
                ' The limit is zero by default. No check for negative values is made here.
                Return _creditLimit
            End Get
            Set(ByVal value As Decimal)
                _creditLimit = value
            End Set
        End Property


        ''' <summary>
        ''' Address Line 1
        ''' </summary>
        Private _addressLine1 As String = String.Empty

        ''' <summary>
        ''' Address Line 1
        ''' </summary>
        Public Property AddressLine1() As String
            Get
                ' There are four fixed address lines, plus postal and country codes. Nothing
                ' splits or joins them, so the caller has to fit a longer address into four lines.
                Return _addressLine1
            End Get
            Set(ByVal value As String)
                _addressLine1 = value
            End Set
        End Property

        ''' <summary>
        ''' Address Line 2
        ''' </summary>
        Private _addressLine2 As String = String.Empty


        ''' <summary>
        ''' Address Line 2
        ''' </summary>
        Public Property AddressLine2() As String
            Get
                Return _addressLine2
            End Get
            Set(ByVal value As String)
                _addressLine2 = value
            End Set
        End Property

        ''' <summary>
        ''' Address Line 3
        ''' </summary>
        Private _addressLine3 As String = String.Empty


        ''' <summary>
        ''' Address Line 3
        ''' </summary>
        Public Property AddressLine3() As String
            Get
                Return _addressLine3
            End Get
            Set(ByVal value As String)
                _addressLine3 = value
            End Set
        End Property


        ''' <summary>
        ''' Address Line 4
        ''' </summary>
        Private _addressLine4 As String = String.Empty

        ''' <summary>
        ''' Address Line 4
        ''' </summary>
        Public Property AddressLine4() As String
            Get
                Return _addressLine4
            End Get
            Set(ByVal value As String)
                _addressLine4 = value
            End Set
        End Property

        ''' <summary>
        ''' Postal Code
        ''' </summary>
        Private _postalCode As String = String.Empty

        ''' <summary>
        ''' Postal Code
        ''' </summary>
        Public Property PostalCode() As String
            Get
                Return _postalCode
            End Get
            Set(ByVal value As String)
                _postalCode = value
            End Set
        End Property

        ''' <summary>
        ''' Country Code
        ''' </summary>
        Private _countryCode As String = String.Empty

        ''' <summary>
        ''' Country Code
        ''' </summary>
        Public Property CountryCode() As String
            Get
                Return _countryCode
            End Get
            Set(ByVal value As String)
                _countryCode = value
            End Set
        End Property

        ''' <summary>
        ''' Contact Name
        ''' </summary>
        Private _contactName As String = String.Empty

        ''' <summary>
        ''' Contact Name
        ''' </summary>
        Public Property ContactName() As String
            Get
                ' Contact name, phone, fax, mobile and e-mail are all free text. None is checked
                ' for format.
                Return _contactName
            End Get
            Set(ByVal value As String)
                _contactName = value
            End Set
        End Property

        ''' <summary>
        ''' Contact Phone Number
        ''' </summary>
        Private _contactPhoneNo As String = String.Empty

        ''' <summary>
        ''' Contact Phone Number
        ''' </summary>
        Public Property ContactPhoneNo() As String
            Get
                Return _contactPhoneNo
            End Get
            Set(ByVal value As String)
                _contactPhoneNo = value
            End Set
        End Property

        ''' <summary>
        ''' Contact Fax
        ''' </summary>
        Private _contactFax As String = String.Empty

        ''' <summary>
        ''' Contact Fax
        ''' </summary>
        Public Property ContactFax() As String
            Get
                Return _contactFax
            End Get
            Set(ByVal value As String)
                _contactFax = value
            End Set
        End Property

        ''' <summary>
        ''' Contact Mobile
        ''' </summary>
        Private _contactMobileNo As String = String.Empty

        ''' <summary>
        ''' Contact Mobile
        ''' </summary>
        Public Property ContactMobileNo() As String
            Get
                Return _contactMobileNo
            End Get
            Set(ByVal value As String)
                _contactMobileNo = value
            End Set
        End Property

        ''' <summary>
        ''' Contact EMail
        ''' </summary>
        Private _contactEMail As String = String.Empty

        ''' <summary>
        ''' Contact EMail
        ''' </summary>
        Public Property ContactEMail() As String
            Get
                Return _contactEMail
            End Get
            Set(ByVal value As String)
                _contactEMail = value
            End Set
        End Property

        ''' <summary>
        ''' Currency Code
        ''' </summary>
        Private _currencyCode As String = String.Empty

        ''' <summary>
        ''' Currency Code
        ''' </summary>
        Public Property CurrencyCode() As String
            Get
                ' The currency code is free text and starts empty. Nothing here checks it against
                ' known currencies.
                Return _currencyCode
            End Get
            Set(ByVal value As String)
                _currencyCode = value
            End Set
        End Property

        ''' <summary>
        ''' Payment Terms In Days
        ''' </summary>
        Private _paymentTermsInDays As Integer

        ''' <summary>
        ''' Payment Terms In Days
        ''' </summary>
        Public Property PaymentTermsInDays() As Integer
            Get
                ' Payment terms are held in whole days. The value is zero by default and has no
                ' range check.
                Return _paymentTermsInDays
            End Get
            Set(ByVal value As Integer)
                _paymentTermsInDays = value
            End Set
        End Property

        ''' <summary>
        ''' Payment Terms Basis
        ''' </summary>
        Private _paymentTermsBasis As TraderPaymentDueFromEnum

        ''' <summary>
        ''' Payment Terms Basis
        ''' </summary>
        Public Property PaymentTermsBasis() As TraderPaymentDueFromEnum
            Get
                ' This is held as TraderPaymentDueFromEnum here, whereas the supplier record uses
                ' a plain Integer. Copying between the two needs a conversion. A new record starts
                ' at the enum's zero value.
                Return _paymentTermsBasis
            End Get
            Set(ByVal value As TraderPaymentDueFromEnum)
                _paymentTermsBasis = value
            End Set
        End Property

        ''' <summary>
        ''' VAT Code Number
        ''' </summary>
        Private _vatCode As Integer

        ''' <summary>
        ''' VAT Code Number
        ''' </summary>
        Public Property VatCode() As Integer
            Get
                ' This is an Integer here but a String on the supplier record, and it starts at
                ' zero. Code shared between the two ledgers has to convert it.
                Return _vatCode
            End Get
            Set(ByVal value As Integer)
                _vatCode = value
            End Set
        End Property


        ''' <summary>
        ''' Default Nominal Account
        ''' </summary>
        Private _defNominalAccount As String = String.Empty

        ''' <summary>
        ''' Default Nominal Account
        ''' </summary>
        Public Property DefaultNominalAccount() As String
            Get
                ' Default nominal account, cost centre and department are stored independently.
                ' Nothing here checks that they name an existing combination.
                Return _defNominalAccount
            End Get
            Set(ByVal value As String)
                _defNominalAccount = value
            End Set
        End Property

        ''' <summary>
        ''' Default Cost Centre
        ''' </summary>
        Private _defCostCentre As String = String.Empty

        ''' <summary>
        ''' Default Cost Centre
        ''' </summary>
        Public Property DefaultCostCentre() As String
            Get
                Return _defCostCentre
            End Get
            Set(ByVal value As String)
                _defCostCentre = value
            End Set
        End Property


        ''' <summary>
        ''' Default Department
        ''' </summary>
        Private _defDepartment As String = String.Empty

        ''' <summary>
        ''' Default Department
        ''' </summary>
        Public Property DefaultDepartment() As String
            Get
                Return _defDepartment
            End Get
            Set(ByVal value As String)
                _defDepartment = value
            End Set
        End Property


        ''' <summary>
        ''' Web Site
        ''' </summary>
        Private _webSite As String = String.Empty

        ''' <summary>
        ''' Web Site
        ''' </summary>
        Public Property WebSite() As String
            Get
                ' The web site is free text, and its form is not checked.
                Return _webSite
            End Get
            Set(ByVal value As String)
                _webSite = value
            End Set
        End Property

#End Region
    End Class
#End Region


#End Region

End Namespace
