Imports Obtaza.SageLink.Base
Imports System

Namespace ObjectStore.SalesOrderProcesing

    ''' <summary>
    ''' Adds contact, tax and country fields to AddressRecord. All of these start as Nothing until
    ''' set.
    ''' </summary>
    Public Class DeliveryAddressRecord
        Inherits AddressRecord

        ''' <summary>
        ''' Each backing field is read and written only by its matching property below, so it always
        ''' holds the last value given to that property.
        ''' </summary>
        Private _contactName As String
        Private _telephoneNo As String
        Private _faxNo As String
        Private _mailAddress As String
        Private _taxNo As String
        Private _taxCode As String
        Private _countryCode As String

        ''' <summary>
        ''' The getter returns the stored string unchanged and the setter stores whatever it gets,
        ''' with no trimming, length check or format validation; an empty string stays empty and
        ''' does not become Nothing.
        ''' </summary>
        Public Property ContactName() As String
            Get
                Return _contactName
            End Get
            Set(ByVal value As String)
                _contactName = value
            End Set
        End Property

        ''' <summary>
        ''' Kept as free text, so spaces, dashes or a leading plus sign stay exactly as given.
        ''' </summary>
        Public Property TelephoneNo() As String
            Get
                Return _telephoneNo
            End Get
            Set(ByVal value As String)
                _telephoneNo = value
            End Set
        End Property

        ''' <summary>
        ''' Independent of TelephoneNo; setting one never copies into or clears the other.
        ''' </summary>
        Public Property FaxNo() As String
            Get
                Return _faxNo
            End Get
            Set(ByVal value As String)
                _faxNo = value
            End Set
        End Property

        ''' <summary>
        ''' No check is made that the value looks like a mail address.
        ''' </summary>
        Public Property MailAddress() As String
            Get
                Return _mailAddress
            End Get
            Set(ByVal value As String)
                _mailAddress = value
            End Set
        End Property

        ''' <summary>
        ''' TaxNo, TaxCode and CountryCode are separate fields, and nothing here keeps them
        ''' consistent with each other.
        ''' </summary>
        Public Property TaxNo() As String
            Get
                Return _taxNo
            End Get
            Set(ByVal value As String)
                _taxNo = value
            End Set
        End Property

        Public Property TaxCode() As String
            Get
                Return _taxCode
            End Get
            Set(ByVal value As String)
                _taxCode = value
            End Set
        End Property

        Public Property CountryCode() As String
            Get
                Return _countryCode
            End Get
            Set(ByVal value As String)
                ' Only this field changes; no inherited AddressRecord member is touched.
                _countryCode = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Adds no members. Having its own type lets the header's InvoiceAddress property accept only
    ''' invoice addresses and DeliveryAddress accept only delivery addresses.
    ''' </summary>
    Public Class InvoiceAddressRecord
        Inherits AddressRecord

    End Class

End Namespace
