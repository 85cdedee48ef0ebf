''' <summary>
''' An entry of a ListSelectionForm list: the text shown and the key it stands for.
''' </summary>
Public Class ListItem

    Private _itemText As String
    Private _itemKey As String

    Public Sub New(ByVal itemText As String, ByVal itemKey As String)
        _itemText = itemText
        _itemKey = itemKey
    End Sub

    Public ReadOnly Property ItemText() As String
        Get
            Return _itemText
        End Get
    End Property

    Public ReadOnly Property ItemKey() As String
        Get
            Return _itemKey
        End Get
    End Property

    ''' <summary>
    ''' A ListBox shows each entry by its ToString, so the list boxes display ItemText while the key
    ''' stays hidden with the object.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return _itemText
    End Function

End Class

''' <summary>
''' The entries of a ListSelectionForm list.
''' </summary>
Public Class ListItemCollection
    Inherits System.Collections.ObjectModel.Collection(Of ListItem)
End Class

''' <summary>
''' A dialog that moves entries from an available list to a selected list; after OK the
''' caller reads SelectedList.
''' </summary>
Public Class ListSelectionForm
    Inherits BaseForm

    ''' <summary>
    ''' The caller's collection; moves never change it, so after a dialog run it still holds every
    ''' entry, chosen or not.
    ''' </summary>
    Private _availableList As New ListItemCollection
    ''' <summary>
    ''' Rebuilt by MoveItems after every move, so it always mirrors the right-hand box in its
    ''' current order.
    ''' </summary>
    Private _selectedList As New ListItemCollection
    Private _lstAvailable As New ListBox
    Private _lstSelected As New ListBox
    Private _lblAvailable As New Label
    Private _lblSelected As New Label
    ''' <summary>
    ''' WithEvents is what lets the Handles clauses of the click methods below attach to these
    ''' buttons.
    ''' </summary>
    Private WithEvents _btnAdd As New System.Windows.Forms.Button
    Private WithEvents _btnRemove As New System.Windows.Forms.Button

    Public Sub New()
        Dim panel As New ButtonPanel
        panel.LayoutType = ButtonPanelLayoutType.OkCancel
        panel.Dock = DockStyle.Bottom
        panel.Height = 40

        _lblAvailable.SetBounds(8, 8, 200, 16)
        _lstAvailable.SetBounds(8, 26, 200, 220)
        _btnAdd.SetBounds(216, 90, 40, 23)
        _btnAdd.Text = ">"
        _btnRemove.SetBounds(216, 120, 40, 23)
        _btnRemove.Text = "<"
        _lblSelected.SetBounds(264, 8, 200, 16)
        _lstSelected.SetBounds(264, 26, 200, 220)
        ' Extended selection lets Shift and Ctrl pick several entries, which one click of > or <
        ' then moves together.
        _lstAvailable.SelectionMode = SelectionMode.MultiExtended
        _lstSelected.SelectionMode = SelectionMode.MultiExtended

        Me.ClientSize = New Size(472, 296)
        Me.Controls.AddRange(New Control() {_lblAvailable, _lstAvailable, _btnAdd, _btnRemove, _lblSelected, _lstSelected, panel})
        Me.Text = "Select"
    End Sub

    ''' <summary>
    ''' Gets or sets the entries to choose from.
    ''' </summary>
    Public Property AvailableList() As ListItemCollection
        Get
            Return _availableList
        End Get
        Set(ByVal value As ListItemCollection)
            ' Only the reference changes here; the list box is filled from it in InitializeForm.
            _availableList = value
        End Set
    End Property

    ''' <summary>
    ''' Gets the entries chosen.
    ''' </summary>
    Public ReadOnly Property SelectedList() As ListItemCollection
        Get
            Return _selectedList
        End Get
    End Property

    Public Property AvailableListTitle() As String
        Get
            Return _lblAvailable.Text
        End Get
        Set(ByVal value As String)
            _lblAvailable.Text = value
        End Set
    End Property

    Public Property SelectedListTitle() As String
        Get
            Return _lblSelected.Text
        End Get
        Set(ByVal value As String)
            _lblSelected.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Fills the available list; call after setting AvailableList.
    ''' </summary>
    Public Overloads Sub InitializeForm()
        MyBase.InitializeForm(True)
        ' A reused dialog starts over: the previous choice is dropped and every entry of
        ' AvailableList returns to the left box, including ones chosen last time.
        _selectedList.Clear()
        _lstSelected.Items.Clear()
        _lstAvailable.Items.Clear()
        For Each item As ListItem In _availableList
            _lstAvailable.Items.Add(item)
        Next
    End Sub

    Private Sub _btnAdd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _btnAdd.Click
        MoveItems(_lstAvailable, _lstSelected)
    End Sub

    Private Sub _btnRemove_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _btnRemove.Click
        MoveItems(_lstSelected, _lstAvailable)
    End Sub

    Private Sub MoveItems(ByVal source As ListBox, ByVal target As ListBox)
        ' The selection is copied first because removing an item from source changes SelectedItems
        ' while it is being walked. With A, B and C listed and A and C selected, A and then C go
        ' to the end of target.
        For Each item As ListItem In source.SelectedItems.Cast(Of ListItem)().ToList()
            source.Items.Remove(item)
            target.Items.Add(item)
        Next
        ' The rebuild runs for either direction and even when nothing was selected, so
        ' SelectedList cannot drift from the box.
        _selectedList.Clear()
        For Each item As ListItem In _lstSelected.Items
            _selectedList.Add(item)
        Next
    End Sub

End Class
