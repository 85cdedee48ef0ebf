' Pairs a heading title with a heading value as one analysis entry on a DataRecord subclass, built
' either empty or from both strings.
Namespace ObjectStore.PurchaseLedger

    Public Class AnalysisCode
        Inherits DataRecord

        ''' <summary>
        ''' Leaves both strings empty rather than Nothing, which matches the field initialisers.
        ''' </summary>
        Public Sub New()
            _headingValue = String.Empty
            _headingTitle = String.Empty
        End Sub

        ''' <summary>
        ''' The heading is the first argument and the value the second, so swapping them silently
        ''' stores each in the other field.
        ''' </summary>
        Public Sub New(ByVal heading As String, ByVal value As String)
            _headingValue = String.Empty
            _headingTitle = String.Empty
            ' Passing Nothing here stores Nothing, because the setters do not substitute an empty
            ' string.
            Me.HeadingTitle = heading
            Me.HeadingValue = value
        End Sub

        ''' <summary>
        ''' Heading Value
        ''' </summary>
        Private _headingValue As String = String.Empty

        ''' <summary>
        ''' HeadingValue
        ''' </summary>
        Public Property HeadingValue() As String
            Get
                Return _headingValue
            End Get
            Set(ByVal value As String)
                _headingValue = value
            End Set
        End Property


        ''' <summary>
        ''' HeadingTitle
        ''' </summary>
        Private _headingTitle As String = String.Empty

        ''' <summary>
        ''' HeadingTitle
        ''' </summary>
        Public Property HeadingTitle() As String
            Get
                Return _headingTitle
            End Get
            Set(ByVal value As String)
                _headingTitle = value
            End Set
        End Property

    End Class
End Namespace
