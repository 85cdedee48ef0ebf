''' <summary>
''' The set of buttons a ButtonPanel shows, and where it puts them.
''' </summary>
Public Enum ButtonPanelLayoutType
    ''' <summary>Save, Cancel and Close on the right.</summary>
    SaveCancelClose
    ''' <summary>OK and Cancel on the right.</summary>
    OkCancel
    ''' <summary>Save and Close on the right.</summary>
    Right
    ''' <summary>Save and Close on the right, wrapping onto a second line when narrow.</summary>
    RightWrap
    ''' <summary>Close in the centre.</summary>
    WrapAndCenter
End Enum

''' <summary>
''' The panel at the foot of a form that creates its own buttons for its layout; BaseForm
''' wires their clicks.
''' </summary>
Public Class ButtonPanel
    Inherits System.Windows.Forms.FlowLayoutPanel

    Private _layoutType As ButtonPanelLayoutType

    Public Sub New()
        Me.Padding = New Padding(3, 6, 3, 3)
        Me.LayoutType = ButtonPanelLayoutType.SaveCancelClose
    End Sub

    ''' <summary>
    ''' Gets or sets the layout; setting it creates the buttons anew.
    ''' </summary>
    Public Property LayoutType() As ButtonPanelLayoutType
        Get
            Return _layoutType
        End Get
        Set(ByVal value As ButtonPanelLayoutType)
            _layoutType = value
            CreateButtons()
        End Set
    End Property

    Private Sub CreateButtons()
        Dim types() As ButtonType

        Select Case _layoutType
            Case ButtonPanelLayoutType.SaveCancelClose
                types = New ButtonType() {ButtonType.Save, ButtonType.Cancel, ButtonType.Close}
            Case ButtonPanelLayoutType.OkCancel
                types = New ButtonType() {ButtonType.Ok, ButtonType.Cancel}
            Case ButtonPanelLayoutType.WrapAndCenter
                types = New ButtonType() {ButtonType.Close}
            Case Else
                types = New ButtonType() {ButtonType.Save, ButtonType.Close}
        End Select

        ' Right to left puts the first button at the far right, so the order is reversed.
        Me.FlowDirection = If(_layoutType = ButtonPanelLayoutType.WrapAndCenter, FlowDirection.LeftToRight, FlowDirection.RightToLeft)
        Me.WrapContents = (_layoutType = ButtonPanelLayoutType.RightWrap)
        Me.Controls.Clear()
        For i As Integer = types.Length - 1 To 0 Step -1
            Me.Controls.Add(New Button(types(i)))
        Next
        CenterButtons()
    End Sub

    Protected Overrides Sub OnResize(ByVal eventargs As EventArgs)
        MyBase.OnResize(eventargs)
        CenterButtons()
    End Sub

    ''' <summary>
    ''' The centred layout keeps its buttons in the middle by the left padding.
    ''' </summary>
    Private Sub CenterButtons()
        If _layoutType <> ButtonPanelLayoutType.WrapAndCenter Then Exit Sub
        Dim buttonsWidth As Integer = 0
        For Each ctrl As Control In Me.Controls
            buttonsWidth += ctrl.Width + ctrl.Margin.Horizontal
        Next
        Me.Padding = New Padding(Math.Max(3, (Me.Width - buttonsWidth) \ 2), 6, 3, 3)
    End Sub

End Class
