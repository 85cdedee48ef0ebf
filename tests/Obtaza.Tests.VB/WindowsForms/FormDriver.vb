Namespace WindowsForms

    ''' <summary>
    ''' Drives a shown form the way a user would: finds its controls by name, tabs out of them,
    ''' and closes the message boxes it opens (recording their count).
    ''' </summary>
    Friend Class FormDriver
        Implements IDisposable

        Private ReadOnly _form As System.Windows.Forms.Form
        Private WithEvents _timer As New System.Windows.Forms.Timer With {.Interval = 100}
        Public MessageBoxes As Integer

        Public Sub New(ByVal form As System.Windows.Forms.Form)
            _form = form
            _form.Show()
            _timer.Start()
        End Sub

        Public Function Find(Of T As System.Windows.Forms.Control)(ByVal name As String) As T
            Return CType(_form.Controls.Find(name, True)(0), T)
        End Function

        ''' <summary>Puts the focus in the control, then tabs on, which validates it.</summary>
        Public Sub Leave(ByVal ctrl As System.Windows.Forms.Control)
            _form.Activate()
            ctrl.Focus()
            _form.SelectNextControl(ctrl, True, True, True, True)
        End Sub

        Private Sub Tick(ByVal sender As Object, ByVal e As EventArgs) Handles _timer.Tick
            For Each box As System.Windows.Forms.Form In System.Windows.Forms.Application.OpenForms.Cast(Of System.Windows.Forms.Form)().ToList()
                If box IsNot _form AndAlso box.Modal Then
                    MessageBoxes += 1
                    box.Close()
                End If
            Next
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            _timer.Dispose()
            _form.Dispose()
        End Sub

    End Class

End Namespace
