Option Strict On

Namespace Collections
    Public Class SageExceptionCollection
        Inherits Generic.List(Of Exception)

        ''' <summary>
        ''' One message per line; an empty collection yields an empty string.
        ''' </summary>
        Public ReadOnly Property ToString() As String
            Get
                Dim sb As New Text.StringBuilder()
                For Each ex As Exception In Me
                    sb.Append(ex.Message)
                    sb.AppendLine()
                Next
                Return sb.ToString
            End Get
        End Property

    End Class
End Namespace
