' An address entry dialog built on BaseForm that maps each address part to one text box, so
' callers read and write the address through string properties instead of the controls. Callers
' should use the parameterless InitializeForm, which forwards to the base overload with True. OK
' handling is left to the base form, while Cancel sets its own result and closes here. On load the
' first line is selected and focused so typing replaces it.
Imports System.Windows.Forms


Public Class AddressInputForm
    Inherits BaseForm

    ''' <summary>
    ''' Each property reads and writes the text box directly, so values set before showing appear in
    ''' the form.
    ''' </summary>
    Public Property AddressLine1() As String
        Get
            Return txtLine1.Text
        End Get
        Set(ByVal Value As String)
            txtLine1.Text = Value
        End Set
    End Property
    Public Property AddressLine2() As String
        Get
            Return txtLine2.Text
        End Get
        Set(ByVal Value As String)
            txtLine2.Text = Value
        End Set
    End Property
    Public Property AddressLine3() As String
        Get
            Return txtLine3.Text
        End Get
        Set(ByVal Value As String)
            txtLine3.Text = Value
        End Set
    End Property
    Public Property AddressLine4() As String
        Get
            Return txtLine4.Text
        End Get
        Set(ByVal Value As String)
            txtLine4.Text = Value
        End Set
    End Property
    Public Property County() As String
        Get
            Return txtCounty.Text
        End Get
        Set(ByVal Value As String)
            Me.txtCounty.Text = Value
        End Set
    End Property
    ''' <summary>
    ''' The mode is held only by the base form, so reading it returns the base value.
    ''' </summary>
    Public Overloads Property FormMode() As FormDisplayMode
        Get
            Return MyBase.FormMode
        End Get
        Set(ByVal Value As FormDisplayMode)
            MyBase.FormMode = Value
            If Value = FormDisplayMode.View Then

            End If
        End Set
    End Property

    Public Overloads Sub InitializeForm()
        'this sub just hides the param'd method as initializeform needs to be available as a public sub - also
        'makes it easier to code and find this method in other code as this is the one forms should call
        Me.InitializeForm(True)
    End Sub

    Protected Overrides Sub OnOkButton_Clicked(ByVal sender As Object, ByVal e As EventArgs)
        MyBase.OnOkButton_Clicked(sender, e)

    End Sub

    Protected Overrides Sub OnCancelButton_Clicked(ByVal sender As Object, ByVal e As EventArgs)

        ' A ShowDialog caller sees Cancel; the base handler is not called.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()

    End Sub
    Private Sub AddressInputForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        txtLine1.SelectAll()
        txtLine1.Focus()
    End Sub

End Class
