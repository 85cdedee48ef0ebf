Namespace ObjectStore.PurchaseLedger

#Region "Nominal Analysis Object"
    ''' <summary>
    ''' NominalAnalysisRecord Object
    ''' </summary>
    ''' <remarks></remarks>
    Public Class NominalAnalysisRecord
        Inherits DataRecord

#Region "Properties"

        ''' <summary>
        ''' Reference Number
        ''' </summary>
        Private _referenceNumber As String = String.Empty

        ''' <summary>
        ''' Reference Number
        ''' </summary>
        Public Property ReferenceNumber() As String
            Get
                ' All strings start empty, so a new line has a blank reference, account, cost
                ' centre, department, tax code and narrative rather than Nothing.
                Return _referenceNumber
            End Get
            Set(ByVal value As String)
                _referenceNumber = value
            End Set
        End Property

        ''' <summary>
        ''' Nomianl account
        ''' </summary>
        Private _nominalAccount As String = String.Empty

        ''' <summary>
        ''' Nomianl account
        ''' </summary>
        Public Property NominalAccount() As String
            Get
                Return _nominalAccount
            End Get
            Set(ByVal value As String)
                _nominalAccount = value
            End Set
        End Property

        ''' <summary>
        ''' Cost Centre
        ''' </summary>
        Private _costCentre As String = String.Empty

        ''' <summary>
        ''' Cost Centre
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
        ''' Department
        ''' </summary>
        Private _department As String = String.Empty

        ''' <summary>
        ''' Department
        ''' </summary>
        Public Property Department() As String
            Get
                Return _department
            End Get
            Set(ByVal value As String)
                _department = value
            End Set
        End Property

        ''' <summary>
        ''' Goods Value
        ''' </summary>
        Private _goodsValue As Decimal

        ''' <summary>
        ''' Goods Value
        ''' </summary>
        Public Property GoodsValue() As Decimal
            Get
                Return _goodsValue
            End Get
            Set(ByVal value As Decimal)
                ' Goods and tax values are stored independently. This class does not work out
                ' TaxValue from GoodsValue and TaxCode. For goods of 100 at a 20 per cent code,
                ' the caller has to set TaxValue to 20 itself.
                _goodsValue = value
            End Set
        End Property

        ''' <summary>
        ''' Tax Code
        ''' </summary>
        Private _taxCode As String = String.Empty

        ''' <summary>
        ''' Tax Code
        ''' </summary>
        Public Property TaxCode() As String
            Get
                Return _taxCode
            End Get
            Set(ByVal value As String)
                _taxCode = value
            End Set
        End Property

        ''' <summary>
        ''' Tax Value
        ''' </summary>
        Private _taxValue As Decimal

        ''' <summary>
        ''' Tax Value
        ''' </summary>
        Public Property TaxValue() As Decimal
            Get
                ' The tax value is stored as given. It is not checked against the rate of the tax
                ' code.
                Return _taxValue
            End Get
            Set(ByVal value As Decimal)
                _taxValue = value
            End Set
        End Property

        ''' <summary>
        ''' Narrative
        ''' </summary>
        Private _narrative As String = String.Empty

        ''' <summary>
        ''' Narrative
        ''' </summary>
        Public Property Narrative() As String
            Get
                Return _narrative
            End Get
            Set(ByVal value As String)
                _narrative = value
            End Set
        End Property

#End Region
    End Class
#End Region


#Region "Tax Analysis Object"
    ''' <summary>
    ''' Tax Analysis Object
    ''' </summary>
    ''' <remarks></remarks>
    Public Class TaxAnalysisRecord
        Inherits DataRecord

#Region "Properties"
        ''' <summary>
        ''' Reference Number
        ''' </summary>
        Private _referenceNumber As String = String.Empty

        ''' <summary>
        ''' Reference Number
        ''' </summary>
        Public Property ReferenceNumber() As String
            Get
                ' This record holds goods and tax per tax code, without nominal account fields.
                ' Nothing here ties it to the nominal lines that share its ReferenceNumber.
                Return _referenceNumber
            End Get
            Set(ByVal value As String)
                _referenceNumber = value
            End Set
        End Property

        ''' <summary>
        ''' Goods Value
        ''' </summary>
        Private _goodsValue As Decimal

        ''' <summary>
        ''' Goods Value
        ''' </summary>
        Public Property GoodsValue() As Decimal
            Get
                Return _goodsValue
            End Get
            Set(ByVal value As Decimal)
                _goodsValue = value
            End Set
        End Property

        ''' <summary>
        ''' Tax Value
        ''' </summary>
        Private _taxValue As Decimal

        ''' <summary>
        ''' Tax Value
        ''' </summary>
        Public Property TaxValue() As Decimal
            Get
                ' The tax value is stored as given and is not derived from GoodsValue.
                Return _taxValue
            End Get
            Set(ByVal value As Decimal)
                _taxValue = value
            End Set
        End Property


        ''' <summary>
        ''' Tax Code
        ''' </summary>
        Private _taxCode As String = String.Empty

        ''' <summary>
        ''' Tax Code
        ''' </summary>
        Public Property TaxCode() As String
            Get
                Return _taxCode
            End Get
            Set(ByVal value As String)
                _taxCode = value
            End Set
        End Property
#End Region
    End Class
#End Region

End Namespace
