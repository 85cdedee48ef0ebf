Imports Xceed.Grid

Namespace XGrid

    ''' <summary>
    ''' A modeless window that finds text in the cells of a grid and makes the row found current.
    ''' </summary>
    Public Class FindForm
        Inherits System.Windows.Forms.Form

        Private _grid As XGridControl
        Private _txtFind As New TextBox
        Private WithEvents _btnFindNext As New System.Windows.Forms.Button

        Public Sub New()
            Dim lbl As New Label
            lbl.Text = "Find what :"
            lbl.SetBounds(8, 11, 70, 16)
            _txtFind.SetBounds(80, 8, 200, 20)
            _btnFindNext.SetBounds(288, 7, 80, 23)
            _btnFindNext.Text = "&Find Next"
            Me.Controls.AddRange(New Control() {lbl, _txtFind, _btnFindNext})
            ' Pressing Enter in the text box runs Find Next, so the user can search again without
            ' clicking.
            Me.AcceptButton = _btnFindNext
            Me.ClientSize = New Size(376, 38)
            Me.FormBorderStyle = FormBorderStyle.FixedToolWindow
            Me.StartPosition = FormStartPosition.CenterScreen
            Me.Text = "Find"
        End Sub

        ''' <summary>
        ''' Sets the grid to search.
        ''' </summary>
        Public Sub InitializeForm(ByVal grid As XGridControl)
            _grid = grid
        End Sub

        Private Sub _btnFindNext_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _btnFindNext.Click
            ' Nothing happens until InitializeForm has set a grid and some text has been typed.
            If _grid Is Nothing OrElse _txtFind.Text = String.Empty Then Exit Sub
            Dim rows As Integer = _grid.DataRows.Count
            Dim start As Integer = 0
            ' The search starts after the current data row; with no data row current it starts at
            ' row 0, and a current last row gives start = rows, which the Mod below wraps to 0.
            If TypeOf _grid.CurrentRow Is Xceed.Grid.DataRow Then start = _grid.DataRows.IndexOf(CType(_grid.CurrentRow, Xceed.Grid.DataRow)) + 1

            ' Searches from the row after the current one round to the current one.
            For i As Integer = 0 To rows - 1
                ' Example: 5 rows with row 3 current gives start 4 and visits rows 4, 0, 1, 2, 3.
                ' With no rows the loop never runs, so Mod never divides by zero and the not-found
                ' message shows.
                Dim row As Xceed.Grid.DataRow = _grid.DataRows((start + i) Mod rows)
                For Each col As Column In _grid.Columns
                    If Not col.Visible Then Continue For
                    Dim value As Object = row.Cells(col.FieldName).Value
                    ' Only visible columns are searched, as a case-insensitive substring match;
                    ' empty cells are skipped.
                    If value IsNot Nothing AndAlso value.ToString().IndexOf(_txtFind.Text, StringComparison.CurrentCultureIgnoreCase) >= 0 Then
                        ' Stopping at the first match leaves that row current, so the next click
                        ' continues from the row after it.
                        _grid.CurrentRow = row
                        Exit Sub
                    End If
                Next
            Next
            MyMessageBox.Show(String.Format("'{0}' was not found.", _txtFind.Text))
        End Sub

    End Class

End Namespace
