Imports Xceed.Grid

Namespace XGrid.Builder

    ''' <summary>
    ''' Column layout shared by the grids.
    ''' </summary>
    Friend Module ColumnBuilder

        ''' <summary>
        ''' Widens the fill column to take the width the other visible columns leave.
        ''' </summary>
        Friend Sub FillColumn(ByVal grid As GridControl, ByVal fillColumnName As String)
            If String.IsNullOrEmpty(fillColumnName) Then Exit Sub
            Dim fill As Column = grid.Columns(fillColumnName)
            If fill Is Nothing OrElse Not fill.Visible Then Exit Sub

            Dim used As Integer = If(grid.RowSelectorPane.Visible, grid.RowSelectorPane.Width, 0) + SystemInformation.VerticalScrollBarWidth
            For Each col As Column In grid.Columns
                If col.Visible AndAlso col IsNot fill Then used += col.Width
            Next
            If grid.ClientSize.Width - used > fill.MinWidth Then fill.Width = grid.ClientSize.Width - used
        End Sub

    End Module

End Namespace
