' Carries warning messages as immutable objects, with subclasses that fix the text for duplicate
' accounts and over-long short names.
Namespace Warnings
    Public Class Warning
        Private _message As String
        Public ReadOnly Property Message() As String
            Get
                Return _message
            End Get
        End Property

        Public Sub New(ByVal message As String)
            Me._message = message
        End Sub
    End Class

    Public Class DuplicateAccountWarning
        Inherits Warning
        Public Sub New(ByVal accountNo As String)
            ' String.Format inserts accountNo into the resource text wherever its {0} placeholder
            ' sits.
            MyBase.New(String.Format(My.Resources.AccountAlreadyExistMessage, accountNo))
        End Sub
    End Class

    Public Class ShortNameLengthWarning
        Inherits Warning
        Public Sub New()
            MyBase.New("Account shortname supplied was greater than allowed 8 characters. This value was automatically trucnated to 8 characters.")
        End Sub
    End Class


End Namespace
