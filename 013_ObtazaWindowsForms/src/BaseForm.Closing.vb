Partial Public Class BaseForm

    ''' <summary>
    ''' Closing a form validates the control that has the focus, as on Windows. Mono's Form.Close
    ''' validates every child instead, so a dialog's Validated handlers (the query builder's value
    ''' and sort boxes) would run again for controls the user has already left.
    ''' </summary>
    Public Overrides Function ValidateChildren() As Boolean
        Return Me.Validate()
    End Function

End Class
