Namespace XGrid

    ''' <summary>
    ''' Tells the grid whether a handler of the row delete key has already removed the row.
    ''' </summary>
    Public Class DeleteRowEventArgs
        Inherits EventArgs

        Private _handled As Boolean

        ''' <summary>
        ''' Set it when the handler did the delete itself (or refused it); the grid then removes nothing.
        ''' </summary>
        Public Property Handled() As Boolean
            Get
                Return _handled
            End Get
            Set(ByVal value As Boolean)
                _handled = value
            End Set
        End Property

    End Class

End Namespace
