Imports Xceed.Grid

Namespace XGrid

    ''' <summary>
    ''' The library's grid: an Xceed grid with the column, row and export helpers the forms use.
    ''' </summary>
    Public Class XGridControl
        Inherits Xceed.Grid.GridControl

        ''' <summary>
        ''' Handles a double click on a data cell of the grid.
        ''' </summary>
        Public Delegate Sub CellDoubleClickEventHandler(ByVal sender As Object, ByVal e As EventArgs)

#Region " Visual styles "

        ''' <summary>
        ''' Plain style: white rows with a grey header.
        ''' </summary>
        Public Sub ApplyVisualStyleSheet1()
            ApplyVisualStyle(Color.White, Color.Gainsboro, Color.Black)
        End Sub

        ''' <summary>
        ''' Light blue style.
        ''' </summary>
        Public Sub ApplyVisualStyleSheet3()
            ApplyVisualStyle(Color.AliceBlue, Color.LightSteelBlue, Color.Black)
        End Sub

        ''' <summary>
        ''' Compact style for lists of files.
        ''' </summary>
        Public Sub ApplyVisualStyleSheetMMS()
            ApplyVisualStyle(Color.WhiteSmoke, Color.SteelBlue, Color.White)
            Me.DataRowTemplate.Height = 18
        End Sub

        Private Sub ApplyVisualStyle(ByVal rowColor As Color, ByVal headerColor As Color, ByVal headerTextColor As Color)
            Me.DataRowTemplate.BackColor = rowColor
            For Each row As Row In Me.FixedHeaderRows
                If TypeOf row Is ColumnManagerRow Then
                    row.BackColor = headerColor
                    row.ForeColor = headerTextColor
                End If
            Next
        End Sub

#End Region

#Region " Columns "

        ''' <summary>
        ''' Hides every column; ShowColumn then brings back the ones wanted.
        ''' </summary>
        Public Sub HideAllColumns()
            For Each col As Column In Me.Columns
                col.Visible = False
            Next
        End Sub

        ''' <summary>
        ''' Shows a column at the given position with its title and width.
        ''' </summary>
        Public Function ShowColumn(ByVal fieldName As String, ByVal visibleIndex As Integer, ByVal title As String, ByVal width As Integer) As Column
            Dim col As Column = GetColumn(fieldName)
            col.Visible = True
            col.VisibleIndex = visibleIndex
            col.Title = title
            col.Width = width
            Return col
        End Function

        ''' <summary>
        ''' Gets the column bound to a field; throws when there is none.
        ''' </summary>
        Public Function GetColumn(ByVal fieldName As String) As Column
            Dim col As Column = Me.Columns(fieldName)
            If col Is Nothing Then Throw New ArgumentException(String.Format("The grid has no column '{0}'.", fieldName))
            Return col
        End Function

#End Region

#Region " Rows and cells "

        ''' <summary>
        ''' Gets whether the current row holds data (not a header, group or summary row).
        ''' </summary>
        Public Function IsCurrentRowDataRow() As Boolean
            Return TypeOf Me.CurrentRow Is Xceed.Grid.DataRow
        End Function

        ''' <summary>
        ''' Gets whether a data row is selected.
        ''' </summary>
        Public Function IsSelectedRowDataRow() As Boolean
            Return Me.SelectedRows.Count > 0 AndAlso TypeOf Me.SelectedRows(0) Is Xceed.Grid.DataRow
        End Function

        ''' <summary>
        ''' Gets the value of a field in the current row.
        ''' </summary>
        Public Function GetCellValue(ByVal fieldName As String) As Object
            Return GetCellValue(fieldName, Me.CurrentRow)
        End Function

        ''' <summary>
        ''' Gets the value of a field in a row as text ("" for a null value).
        ''' </summary>
        Public Function GetCellValueAsString(ByVal fieldName As String, ByVal row As Row) As String
            Dim value As Object = GetCellValue(fieldName, row)
            If value Is Nothing OrElse IsDBNull(value) Then Return String.Empty
            Return value.ToString()
        End Function

        Protected Function GetCellValue(ByVal fieldName As String, ByVal row As Row) As Object
            If row Is Nothing Then Throw New ArgumentNullException("row")
            Return row.Cells(fieldName).Value
        End Function

#End Region

#Region " Export "

        ''' <summary>
        ''' Writes the grid to an Excel (XML spreadsheet) file in the folder and returns its path.
        ''' </summary>
        Public Function ExportToExcel(ByVal folder As String) As String
            Dim fileName As String = String.Format("{0}_{1}.xml", If(String.IsNullOrEmpty(Me.Name), "Export", Me.Name), DateTime.Now.ToString("yyyyMMdd_HHmmss"))
            Dim file As String = System.IO.Path.Combine(folder, fileName)
            Dim exporter As New XLExporter(Me)
            exporter.Export(file)
            Return file
        End Function

#End Region

    End Class

End Namespace
